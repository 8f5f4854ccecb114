' Holds one serializable record of five strings and two Long numbers, each kept in a private field
' and read and written through a matching property. Each setter compares the incoming value with
' the stored one. Only when they differ does it store the value and pass the property name to the
' inherited RaisePropertyChanged. Strings are compared by reference and Longs by value, so the two
' kinds decide "changed" differently, and the properties need no call order.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Construction
Imports Norvivex
Imports Telbetra.Framework.Services.Tags.Models.DataModels

Namespace Global.Norvivex
	''' <summary>
	''' The serializer identifies this record by the contract name and namespace given here, not by
	''' the class name, so editing them stops exchange with peers that use the current values.
	''' IsReference writes an instance that is shared in an object graph once and refers back to it,
	''' rather than copying it.
	''' </summary>
	<System.Serializable(), _
	 System.Diagnostics.DebuggerStepThrough(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
	 System.Runtime.Serialization.DataContractAttribute(Name:="kunden_farben_folien", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
	Public Class kunden_farben_folien
		Inherits EntityObject

		''' <summary>
		''' OptionalField lets deserialization accept data that lacks this field and leaves the
		''' field at its default: Nothing for strings, 0 for Longs. Each field below carries the
		''' same attribute with the same effect.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private dekor_as400idField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private farbe_as400idField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private folie_as400idField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private idField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private kunden_codeField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private kunden_idField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private pulver_as400idField As String

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property dekor_as400id() As String
			Get
				Return Me.dekor_as400idField
			End Get
			Set(ByVal value As String)
				' ReferenceEquals checks for the same instance, not equal text. Nothing against
				' Nothing stays silent, but a new string with the same characters as the stored
				' one is still stored and reported.
				If Not Object.ReferenceEquals(Me.dekor_as400idField, value) Then
					Me.dekor_as400idField = value
					' This literal must match the property name exactly, because renaming the
					' property without editing it would report a name that no longer exists.
					Me.RaisePropertyChanged("dekor_as400id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property farbe_as400id() As String
			Get
				Return Me.farbe_as400idField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.farbe_as400idField, value) Then
					Me.farbe_as400idField = value
					Me.RaisePropertyChanged("farbe_as400id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property folie_as400id() As String
			Get
				Return Me.folie_as400idField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.folie_as400idField, value) Then
					Me.folie_as400idField = value
					Me.RaisePropertyChanged("folie_as400id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property id() As Long
			Get
				Return Me.idField
			End Get
			Set(ByVal value As Long)
				' Long.Equals compares values. On a new instance id is 0, so assigning 0 is
				' silent, assigning 7 stores it and reports 'id' once, and assigning 7 again is
				' silent.
				If Not Me.idField.Equals(value) Then
					Me.idField = value
					Me.RaisePropertyChanged("id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property kunden_code() As String
			Get
				Return Me.kunden_codeField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.kunden_codeField, value) Then
					Me.kunden_codeField = value
					Me.RaisePropertyChanged("kunden_code")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property kunden_id() As Long
			Get
				Return Me.kunden_idField
			End Get
			Set(ByVal value As Long)
				If Not Me.kunden_idField.Equals(value) Then
					Me.kunden_idField = value
					Me.RaisePropertyChanged("kunden_id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property pulver_as400id() As String
			Get
				Return Me.pulver_as400idField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.pulver_as400idField, value) Then
					Me.pulver_as400idField = value
					Me.RaisePropertyChanged("pulver_as400id")
				End If
			End Set
		End Property
	End Class
End Namespace
