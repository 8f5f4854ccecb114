' Holds one serializable record that mixes Long, Integer and String values, each behind a property
' whose setter writes and reports only a differing value. Numbers are compared with Equals and
' strings by instance, and each change goes to the inherited RaisePropertyChanged under the
' property's name.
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
	 System.Runtime.Serialization.DataContractAttribute(Name:="modelltyp", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
	Public Class modelltyp
		Inherits EntityObject

		''' <summary>
		''' glasid, id and modellid are Long, while the two fields after id are Integer. Values must
		''' be converted to move between them.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private glasidField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private idField As Long

		''' <summary>
		''' This field is Integer, so it holds at most 2,147,483,647. Under Option Strict On, a Long
		''' must be passed through an explicit conversion such as CInt. CInt(3000000000L) throws
		''' OverflowException instead of storing a value.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private idmodellstammField As Integer

		<System.Runtime.Serialization.OptionalField()> _
		Private idtypenstammField As Integer

		<System.Runtime.Serialization.OptionalField()> _
		Private materialField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private modellidField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private preislisteField As String

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property glasid() As Long
			Get
				Return Me.glasidField
			End Get
			Set(ByVal value As Long)
				' On a new instance glasid is 0, so assigning 0 leaves the record silent. Setting
				' it to 12 stores 12 and reports 'glasid'.
				If Not Me.glasidField.Equals(value) Then
					Me.glasidField = value
					Me.RaisePropertyChanged("glasid")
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
		Public Property idmodellstamm() As Integer
			Get
				Return Me.idmodellstammField
			End Get
			Set(ByVal value As Integer)
				' Integer.Equals compares values, so writing the same number twice reports only
				' the first change.
				If Not Me.idmodellstammField.Equals(value) Then
					Me.idmodellstammField = value
					Me.RaisePropertyChanged("idmodellstamm")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property idtypenstamm() As Integer
			Get
				Return Me.idtypenstammField
			End Get
			Set(ByVal value As Integer)
				If Not Me.idtypenstammField.Equals(value) Then
					Me.idtypenstammField = value
					Me.RaisePropertyChanged("idtypenstamm")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property material() As String
			Get
				Return Me.materialField
			End Get
			Set(ByVal value As String)
				' material is compared by instance, so text that is equal but newly built still
				' counts as a change and is reported.
				If Not Object.ReferenceEquals(Me.materialField, value) Then
					Me.materialField = value
					Me.RaisePropertyChanged("material")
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
		Public Property preisliste() As String
			Get
				Return Me.preislisteField
			End Get
			Set(ByVal value As String)
				' preisliste is free text with no validation, and Nothing is stored like any other
				' value.
				If Not Object.ReferenceEquals(Me.preislisteField, value) Then
					Me.preislisteField = value
					Me.RaisePropertyChanged("preisliste")
				End If
			End Set
		End Property
	End Class
End Namespace
