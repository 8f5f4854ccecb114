' Holds one serializable record of twenty-seven values, most of them Booleans, plus Long
' identifiers, two Integers and several strings, each behind a property. Every setter compares the
' new value with the stored one. Only when they differ does it overwrite the field and report the
' property name to the inherited RaisePropertyChanged. Value types are compared by value and
' strings by instance. No setter reads or changes another field, so the Boolean values can be
' combined freely and set in any order without one clearing another.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Construction
Imports Norvivex
Imports Telbetra.Framework.Services.Tags.Models.DataModels

Namespace Global.Norvivex
	''' <summary>
	''' Serialization identifies the record by the contract name and namespace given here.
	''' IsReference keeps a single instance that several places in a graph point to as one shared
	''' object when the graph is read back.
	''' </summary>
	<System.Serializable(), _
	 System.Diagnostics.DebuggerStepThrough(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
	 System.Runtime.Serialization.DataContractAttribute(Name:="variante", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
	Public Class variante
		Inherits EntityObject

		''' <summary>
		''' Each Boolean field starts as False and each Long or Integer field starts as 0.
		''' OptionalField keeps those defaults when incoming data lacks a field.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private anzeigenField As Boolean

		''' <summary>
		''' as400id is free text. No length or format is checked, and Nothing is a valid stored
		''' value.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private as400idField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private aussenField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private bezeichnungField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private checkedField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private dateinameField As String

		''' <summary>
		''' defaultfarbid and defaulttexturid are plain Long values. Nothing here confirms that they
		''' point to an existing record.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private defaultfarbidField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private defaulttexturidField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private designfeldField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private faerbbarField As Boolean

		''' <summary>
		''' The paired _alu and _kunststoff fields for colour groups and texture groups are
		''' independent. Setting one of a pair never touches the other.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private farbengrpid_aluField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private farbengrpid_kunststoffField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private fuellungField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private gruppeField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private guidField As String

		<System.Runtime.Serialization.OptionalField()> _
		Private idField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private indoor_designField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private innenField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private kassetteField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private modellidField As Long

		''' <summary>
		''' modellminweight and poslayer are Integer and start at 0. Assigning 0 to a new instance
		''' reports nothing, while any other value, negative included, is stored and reported.
		''' </summary>
		<System.Runtime.Serialization.OptionalField()> _
		Private modellminweightField As Integer

		<System.Runtime.Serialization.OptionalField()> _
		Private ornamentrahmenField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private poslayerField As Integer

		<System.Runtime.Serialization.OptionalField()> _
		Private rosetteField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private sockelblechField As Boolean

		<System.Runtime.Serialization.OptionalField()> _
		Private texturgrpid_aluField As Long

		<System.Runtime.Serialization.OptionalField()> _
		Private texturgrpid_kunststoffField As Long

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property anzeigen() As Boolean
			Get
				Return Me.anzeigenField
			End Get
			Set(ByVal value As Boolean)
				' The Boolean test compares values. On a new instance anzeigen is False, so
				' assigning False is silent and assigning True reports 'anzeigen'.
				If Not Me.anzeigenField.Equals(value) Then
					Me.anzeigenField = value
					Me.RaisePropertyChanged("anzeigen")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property as400id() As String
			Get
				Return Me.as400idField
			End Get
			Set(ByVal value As String)
				' ReferenceEquals decides whether to store. Two separately built strings with the
				' text "A1" count as different, so the second assignment replaces the first and
				' reports again.
				If Not Object.ReferenceEquals(Me.as400idField, value) Then
					Me.as400idField = value
					Me.RaisePropertyChanged("as400id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property aussen() As Boolean
			Get
				Return Me.aussenField
			End Get
			Set(ByVal value As Boolean)
				' aussen and innen are separate flags. Both can be True or both False at once,
				' because no setter clears the other.
				If Not Me.aussenField.Equals(value) Then
					Me.aussenField = value
					Me.RaisePropertyChanged("aussen")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property bezeichnung() As String
			Get
				Return Me.bezeichnungField
			End Get
			Set(ByVal value As String)
				If Not Object.ReferenceEquals(Me.bezeichnungField, value) Then
					Me.bezeichnungField = value
					Me.RaisePropertyChanged("bezeichnung")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property checked() As Boolean
			Get
				Return Me.checkedField
			End Get
			Set(ByVal value As Boolean)
				' checked is written and reported like the other flags. Any meaning beyond that is
				' left to code that reads it.
				If Not Me.checkedField.Equals(value) Then
					Me.checkedField = value
					Me.RaisePropertyChanged("checked")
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
		Public Property defaultfarbid() As Long
			Get
				Return Me.defaultfarbidField
			End Get
			Set(ByVal value As Long)
				' Setting defaultfarbid from 0 to 15 reports once. Setting 15 again compares equal
				' and reports nothing.
				If Not Me.defaultfarbidField.Equals(value) Then
					Me.defaultfarbidField = value
					Me.RaisePropertyChanged("defaultfarbid")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property defaulttexturid() As Long
			Get
				Return Me.defaulttexturidField
			End Get
			Set(ByVal value As Long)
				If Not Me.defaulttexturidField.Equals(value) Then
					Me.defaulttexturidField = value
					Me.RaisePropertyChanged("defaulttexturid")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property designfeld() As Boolean
			Get
				Return Me.designfeldField
			End Get
			Set(ByVal value As Boolean)
				If Not Me.designfeldField.Equals(value) Then
					Me.designfeldField = value
					Me.RaisePropertyChanged("designfeld")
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
		Public Property farbengrpid_alu() As Long
			Get
				Return Me.farbengrpid_aluField
			End Get
			Set(ByVal value As Long)
				' Long values up to 9,223,372,036,854,775,807 fit here without conversion, and the
				' equality test is exact.
				If Not Me.farbengrpid_aluField.Equals(value) Then
					Me.farbengrpid_aluField = value
					Me.RaisePropertyChanged("farbengrpid_alu")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property farbengrpid_kunststoff() As Long
			Get
				Return Me.farbengrpid_kunststoffField
			End Get
			Set(ByVal value As Long)
				If Not Me.farbengrpid_kunststoffField.Equals(value) Then
					Me.farbengrpid_kunststoffField = value
					Me.RaisePropertyChanged("farbengrpid_kunststoff")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property fuellung() As Boolean
			Get
				Return Me.fuellungField
			End Get
			Set(ByVal value As Boolean)
				If Not Me.fuellungField.Equals(value) Then
					Me.fuellungField = value
					Me.RaisePropertyChanged("fuellung")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property gruppe() As String
			Get
				Return Me.gruppeField
			End Get
			Set(ByVal value As String)
				' gruppe is stored as given. Values that differ only in letter case or spacing are
				' separate instances and therefore count as changes.
				If Not Object.ReferenceEquals(Me.gruppeField, value) Then
					Me.gruppeField = value
					Me.RaisePropertyChanged("gruppe")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property guid() As String
			Get
				Return Me.guidField
			End Get
			Set(ByVal value As String)
				' guid is a String, not a Guid, so no format is checked and an empty string is
				' stored like any other value.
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
				' id is one of three Long identifiers with the same value test, alongside modellid
				' and the group ids.
				If Not Me.idField.Equals(value) Then
					Me.idField = value
					Me.RaisePropertyChanged("id")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property indoor_design() As Boolean
			Get
				Return Me.indoor_designField
			End Get
			Set(ByVal value As Boolean)
				If Not Me.indoor_designField.Equals(value) Then
					Me.indoor_designField = value
					Me.RaisePropertyChanged("indoor_design")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property innen() As Boolean
			Get
				Return Me.innenField
			End Get
			Set(ByVal value As Boolean)
				' Boolean.Equals compares values, so flipping innen from False to True and back to
				' False reports 'innen' twice.
				If Not Me.innenField.Equals(value) Then
					Me.innenField = value
					Me.RaisePropertyChanged("innen")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property kassette() As Boolean
			Get
				Return Me.kassetteField
			End Get
			Set(ByVal value As Boolean)
				If Not Me.kassetteField.Equals(value) Then
					Me.kassetteField = value
					Me.RaisePropertyChanged("kassette")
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
		Public Property modellminweight() As Integer
			Get
				Return Me.modellminweightField
			End Get
			Set(ByVal value As Integer)
				' Under Option Strict On, a Long passed here needs CInt, which throws
				' OverflowException for values above 2,147,483,647 instead of truncating them.
				If Not Me.modellminweightField.Equals(value) Then
					Me.modellminweightField = value
					Me.RaisePropertyChanged("modellminweight")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property ornamentrahmen() As Boolean
			Get
				Return Me.ornamentrahmenField
			End Get
			Set(ByVal value As Boolean)
				If Not Me.ornamentrahmenField.Equals(value) Then
					Me.ornamentrahmenField = value
					Me.RaisePropertyChanged("ornamentrahmen")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property poslayer() As Integer
			Get
				Return Me.poslayerField
			End Get
			Set(ByVal value As Integer)
				' poslayer accepts any Integer. A caller that sorts or indexes by it must handle
				' negative values and 0.
				If Not Me.poslayerField.Equals(value) Then
					Me.poslayerField = value
					Me.RaisePropertyChanged("poslayer")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property rosette() As Boolean
			Get
				Return Me.rosetteField
			End Get
			Set(ByVal value As Boolean)
				' rosette, sockelblech and the other flags report only on a real change, so
				' assigning the current value can be repeated without producing notifications.
				If Not Me.rosetteField.Equals(value) Then
					Me.rosetteField = value
					Me.RaisePropertyChanged("rosette")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property sockelblech() As Boolean
			Get
				Return Me.sockelblechField
			End Get
			Set(ByVal value As Boolean)
				If Not Me.sockelblechField.Equals(value) Then
					Me.sockelblechField = value
					Me.RaisePropertyChanged("sockelblech")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property texturgrpid_alu() As Long
			Get
				Return Me.texturgrpid_aluField
			End Get
			Set(ByVal value As Long)
				' texturgrpid_alu and texturgrpid_kunststoff start at 0. Assigning 0 to a new
				' instance reports nothing, so a listener cannot tell an explicit 0 from an
				' untouched field.
				If Not Me.texturgrpid_aluField.Equals(value) Then
					Me.texturgrpid_aluField = value
					Me.RaisePropertyChanged("texturgrpid_alu")
				End If
			End Set
		End Property

		<System.Runtime.Serialization.DataMemberAttribute()> _
		Public Property texturgrpid_kunststoff() As Long
			Get
				Return Me.texturgrpid_kunststoffField
			End Get
			Set(ByVal value As Long)
				If Not Me.texturgrpid_kunststoffField.Equals(value) Then
					Me.texturgrpid_kunststoffField = value
					' Each literal passed to RaisePropertyChanged matches its property name, so
					' renaming a property means editing its string as well.
					Me.RaisePropertyChanged("texturgrpid_kunststoff")
				End If
			End Set
		End Property
	End Class
End Namespace
