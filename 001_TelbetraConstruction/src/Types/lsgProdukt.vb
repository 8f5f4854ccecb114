' Holds one product record made of fixed-width FixedString fields, numeric values, a four-element
' lsgProduktScheibe array, a three-element lsgProduktSzr array and two nested records, and
' converts it to and from a flat byte array. Serialize sizes an ArchiveStream with SizeOf and then
' writes each member through Utility.Serialize in a fixed order. Deserialize reads the members
' back in that same order from an ArchiveStream built over the bytes. The member lists in
' Deserialize, SizeOf and Serialize therefore have to change together. Clone builds a fresh
' instance and copies or clones every member, so the copy shares no FixedString, array or nested
' record with the source.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
Public NotInheritable Class lsgProdukt
	Implements ISimpleCloneable(Of lsgProdukt), ITransformable

#Region "Fields"
	Private m_bFolgeProdukt As Short
	''' <summary>
	''' The lengths given here (20, 20, 100, 150, 20, 10, 50, 20 and 19, which sum to 409
	''' characters) fix each text field's width, because every setter passes the field's current
	''' Length into the new FixedString.
	''' </summary>
	Private m_sLieferant As New FixedString(20)
	Private m_sKey As New FixedString(20)
	Private m_sBez As New FixedString(100)
	Private m_sText As New FixedString(150)
	Private m_sPreisGruppe As New FixedString(20)
	Private m_sSortKz As New FixedString(10)
	Private m_iAufbauArt As Short
	Private m_eDicke As Single
	Private m_iEigenschaften As Short
	Private m_dUG As Double
	Private m_dG As Double
	Private m_dSC As Double
	Private m_dTL As Double
	Private m_dRL As Double
	Private m_dRA As Double
	Private m_dRW As Double
	Private m_dPsi As Double
	Private m_iWS As Integer
	Private m_sWSbez As New FixedString(50)
	''' <summary>
	''' New T(3) {} creates indices 0 to 3, so tGlas always has four slots; the tGlas setter rejects
	''' arrays of any other length.
	''' </summary>
	Private m_tGlas As lsgProduktScheibe() = New lsgProduktScheibe(3) {}
	''' <summary>
	''' Indices 0 to 2, so tSzr always has three slots, and its setter enforces this.
	''' </summary>
	Private m_tSzr As lsgProduktSzr() = New lsgProduktSzr(2) {}
	Private m_tRandVerbund As New lsgProduktRandVerbund
	Private m_tPreise As New lsgProduktPreise
	Private m_iChByte As Short
	Private m_sPermittedBy As New FixedString(20)
	Private m_sPermittedAt As New FixedString(19)
#End Region

	' CURRENT VERSION
	Private Const s_Version As Integer = 1

#Region "Constructors"

	''' <summary>
	''' Utility.Initialize prepares both arrays before the instance is used; Clone relies on this,
	''' because it copies into the arrays of a freshly constructed result.
	''' </summary>
	Public Sub New()
		Utility.Initialize(Of lsgProduktScheibe)(tGlas)
		Utility.Initialize(Of lsgProduktSzr)(tSzr)
	End Sub

	''' <summary>
	''' Builds the record only from the bytes. The arrays are initialized first, as the
	''' parameterless constructor does.
	''' </summary>
	Public Sub New(ByVal transformation() As Byte)
		' Chaining to New() first means Deserialize writes into arrays that are already
		' initialized, just as it would for an instance built with the parameterless constructor.
		Me.New()
		' Deserialize all transform relevant fields from a given array
		Deserialize(transformation)
	End Sub
#End Region

#Region "Properties"
	Public Property bFolgeProdukt() As Short
		Get
			Return m_bFolgeProdukt
		End Get
		Set(ByVal value As Short)
			m_bFolgeProdukt = value
		End Set
	End Property

	Public Property sLieferant() As FixedString
		Get
			Return m_sLieferant
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			' The caller's value is not stored. A new FixedString is built with this field's
			' existing length, so for example assigning any value to sKey still yields a field
			' constructed with width 20. The same pattern is repeated in every FixedString setter
			' below.
			m_sLieferant = New FixedString(m_sLieferant.Length, value)
		End Set
	End Property

	Public Property sKey() As FixedString
		Get
			Return m_sKey
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_sKey = New FixedString(m_sKey.Length, value)
		End Set
	End Property

	Public Property sBez() As FixedString
		Get
			Return m_sBez
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_sBez = New FixedString(m_sBez.Length, value)
		End Set
	End Property

	Public Property sText() As FixedString
		Get
			Return m_sText
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_sText = New FixedString(m_sText.Length, value)
		End Set
	End Property

	Public Property sPreisGruppe() As FixedString
		Get
			Return m_sPreisGruppe
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_sPreisGruppe = New FixedString(m_sPreisGruppe.Length, value)
		End Set
	End Property

	Public Property sSortKz() As FixedString
		Get
			Return m_sSortKz
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_sSortKz = New FixedString(m_sSortKz.Length, value)
		End Set
	End Property

	Public Property iAufbauArt() As Short
		Get
			Return m_iAufbauArt
		End Get
		Set(ByVal value As Short)
			m_iAufbauArt = value
		End Set
	End Property

	Public Property eDicke() As Single
		Get
			Return m_eDicke
		End Get
		Set(ByVal value As Single)
			m_eDicke = value
		End Set
	End Property

	Public Property iEigenschaften() As Short
		Get
			Return m_iEigenschaften
		End Get
		Set(ByVal value As Short)
			m_iEigenschaften = value
		End Set
	End Property

	Public Property dUG() As Double
		Get
			Return m_dUG
		End Get
		Set(ByVal value As Double)
			m_dUG = value
		End Set
	End Property

	Public Property dG() As Double
		Get
			Return m_dG
		End Get
		Set(ByVal value As Double)
			m_dG = value
		End Set
	End Property

	Public Property dSC() As Double
		Get
			Return m_dSC
		End Get
		Set(ByVal value As Double)
			m_dSC = value
		End Set
	End Property

	Public Property dTL() As Double
		Get
			Return m_dTL
		End Get
		Set(ByVal value As Double)
			m_dTL = value
		End Set
	End Property

	Public Property dRL() As Double
		Get
			Return m_dRL
		End Get
		Set(ByVal value As Double)
			m_dRL = value
		End Set
	End Property

	Public Property dRA() As Double
		Get
			Return m_dRA
		End Get
		Set(ByVal value As Double)
			m_dRA = value
		End Set
	End Property

	Public Property dRW() As Double
		Get
			Return m_dRW
		End Get
		Set(ByVal value As Double)
			m_dRW = value
		End Set
	End Property

	Public Property dPsi() As Double
		Get
			Return m_dPsi
		End Get
		Set(ByVal value As Double)
			m_dPsi = value
		End Set
	End Property

	Public Property iWS() As Integer
		Get
			Return m_iWS
		End Get
		Set(ByVal value As Integer)
			m_iWS = value
		End Set
	End Property

	Public Property sWSbez() As FixedString
		Get
			Return m_sWSbez
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_sWSbez = New FixedString(m_sWSbez.Length, value)
		End Set
	End Property

	Public Property tGlas() As lsgProduktScheibe()
		Get
			Return m_tGlas
		End Get
		Set(ByVal value As lsgProduktScheibe())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			' A length mismatch is rejected rather than resizing the array, which keeps the slot
			' count that SizeOf, Serialize and Deserialize depend on.
			If m_tGlas.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If
			' The elements are copied into the existing array, so the array instance owned by this
			' record is never replaced, and references already obtained from the getter stay
			' valid.
			Array.Copy(value, m_tGlas, value.Length)
		End Set
	End Property

	Public Property tSzr() As lsgProduktSzr()
		Get
			Return m_tSzr
		End Get
		Set(ByVal value As lsgProduktSzr())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If m_tSzr.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If
			Array.Copy(value, m_tSzr, value.Length)
		End Set
	End Property

	Public Property tRandVerbund() As lsgProduktRandVerbund
		Get
			Return m_tRandVerbund
		End Get
		Set(ByVal value As lsgProduktRandVerbund)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			' Unlike the string and array setters, this one stores the caller's reference
			' directly, so later changes the caller makes to that object show up in this record.
			' tPreise below behaves the same way.
			m_tRandVerbund = value
		End Set
	End Property

	Public Property tPreise() As lsgProduktPreise
		Get
			Return m_tPreise
		End Get
		Set(ByVal value As lsgProduktPreise)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_tPreise = value
		End Set
	End Property

	Public Property iChByte() As Short
		Get
			Return m_iChByte
		End Get
		Set(ByVal value As Short)
			m_iChByte = value
		End Set
	End Property

	Public Property sPermittedBy() As FixedString
		Get
			Return m_sPermittedBy
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_sPermittedBy = New FixedString(m_sPermittedBy.Length, value)
		End Set
	End Property

	Public Property sPermittedAt() As FixedString
		Get
			Return m_sPermittedAt
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_sPermittedAt = New FixedString(m_sPermittedAt.Length, value)
		End Set
	End Property
#End Region

#Region "Transformable"
	'
	'Version of the serialization algorithm (must be used only
	'after buffer validation and forwarded to every transformable
	'stored within this object)
	'
	Public ReadOnly Property Version As Integer Implements ITransformable.Version
		Get
			' Serialize writes no version field into the bytes; this value is only reported
			' through the property.
			Return s_Version
		End Get
	End Property

	''' <summary>
	''' The members must be read in exactly the order Serialize writes them, because the stream has
	''' no field markers and each read starts where the previous one ended.
	''' </summary>
	Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

		' Storage for the serialized data
		Dim stream As New ArchiveStream(transformation)

		Try

			' Restore every single member (using utility functions)
			Utility.Deserialize(stream, bFolgeProdukt)
			Utility.Deserialize(stream, sLieferant)
			Utility.Deserialize(stream, sKey)
			Utility.Deserialize(stream, sBez)
			Utility.Deserialize(stream, sText)
			Utility.Deserialize(stream, sPreisGruppe)
			Utility.Deserialize(stream, sSortKz)
			Utility.Deserialize(stream, iAufbauArt)
			Utility.Deserialize(stream, eDicke)
			Utility.Deserialize(stream, iEigenschaften)
			Utility.Deserialize(stream, dUG)
			Utility.Deserialize(stream, dG)
			Utility.Deserialize(stream, dSC)
			Utility.Deserialize(stream, dTL)
			Utility.Deserialize(stream, dRL)
			Utility.Deserialize(stream, dRA)
			Utility.Deserialize(stream, dRW)
			Utility.Deserialize(stream, dPsi)
			Utility.Deserialize(stream, iWS)
			Utility.Deserialize(stream, sWSbez)
			' The arrays are filled with the element counts fixed at construction, four for tGlas
			' and three for tSzr.
			Utility.Deserialize(stream, tGlas)
			Utility.Deserialize(stream, tSzr)
			Utility.Deserialize(stream, tRandVerbund)
			Utility.Deserialize(stream, tPreise)
			Utility.Deserialize(stream, iChByte)
			Utility.Deserialize(stream, sPermittedBy)
			Utility.Deserialize(stream, sPermittedAt)

		Finally
			' This runs in Finally, so the stream is flushed and closed even if a read throws; the
			' exception still propagates to the caller.
			stream.Flush()
			stream.Close()
		End Try

	End Sub

	''' <summary>
	''' The nested records and arrays are cloned rather than assigned, so editing the clone never
	''' touches this instance.
	''' </summary>
	Public Function Clone() As lsgProdukt Implements ISimpleCloneable(Of lsgProdukt).Clone
		' Create the clone instance
		Dim result As New lsgProdukt

		' Clone every single member (using utility functions)
		result.bFolgeProdukt = bFolgeProdukt
		' The FixedString setter wraps the clone once more in a new FixedString of the target
		' field's length.
		result.sLieferant = sLieferant.Clone()
		result.sKey = sKey.Clone()
		result.sBez = sBez.Clone()
		result.sText = sText.Clone()
		result.sPreisGruppe = sPreisGruppe.Clone()
		result.sSortKz = sSortKz.Clone()
		result.iAufbauArt = iAufbauArt
		result.eDicke = eDicke
		result.iEigenschaften = iEigenschaften
		result.dUG = dUG
		result.dG = dG
		result.dSC = dSC
		result.dTL = dTL
		result.dRL = dRL
		result.dRA = dRA
		result.dRW = dRW
		result.dPsi = dPsi
		result.iWS = iWS
		result.sWSbez = sWSbez.Clone()

		' The elements are cloned into the result's own arrays, which its constructor already
		' initialized; the arrays are never swapped.
		Utility.Clone(Of lsgProduktScheibe)(tGlas, result.tGlas)
		Utility.Clone(Of lsgProduktSzr)(tSzr, result.tSzr)
		' Clone is used here because the tRandVerbund and tPreise setters keep the reference they
		' are given.
		result.tRandVerbund = tRandVerbund.Clone()
		result.tPreise = tPreise.Clone()
		result.iChByte = iChByte
		result.sPermittedBy = sPermittedBy.Clone()
		result.sPermittedAt = sPermittedAt.Clone()

		Return result
	End Function

	'
	'Size (number of bytes) of the serialized object
	'
	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		' The total must equal the byte count Serialize produces, since it is used to size the
		' stream up front.
		Dim result As Integer = 0

		' Add the size of every single member
		result += Utility.SizeOf(bFolgeProdukt)
		result += Utility.SizeOf(sLieferant)
		result += Utility.SizeOf(sKey)
		result += Utility.SizeOf(sBez)
		result += Utility.SizeOf(sText)
		result += Utility.SizeOf(sPreisGruppe)
		result += Utility.SizeOf(sSortKz)
		result += Utility.SizeOf(iAufbauArt)
		result += Utility.SizeOf(eDicke)
		result += Utility.SizeOf(iEigenschaften)
		result += Utility.SizeOf(dUG)
		result += Utility.SizeOf(dG)
		result += Utility.SizeOf(dSC)
		result += Utility.SizeOf(dTL)
		result += Utility.SizeOf(dRL)
		result += Utility.SizeOf(dRA)
		result += Utility.SizeOf(dRW)
		result += Utility.SizeOf(dPsi)
		result += Utility.SizeOf(iWS)
		result += Utility.SizeOf(sWSbez)
		result += Utility.SizeOf(tGlas)
		result += Utility.SizeOf(tSzr)
		' tPreise is added before tRandVerbund, the reverse of the serialization order; this has
		' no effect because only the sum matters.
		result += Utility.SizeOf(tPreise)
		result += Utility.SizeOf(tRandVerbund)
		result += Utility.SizeOf(iChByte)
		result += Utility.SizeOf(sPermittedBy)
		result += Utility.SizeOf(sPermittedAt)

		Return result

	End Function

	'
	'Serialize the object within a byte array
	'
	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		' The stream is created with the size computed by SizeOf, so any member added to the
		' writes below must also be added to SizeOf.
		Dim stream As New ArchiveStream(SizeOf)
		Dim result() As Byte = Nothing

		' If a write throws, the stream is still flushed and closed in Finally, and the exception
		' reaches the caller instead of a result.
		Try

			' Pack every single member into the stream
			stream.WriteBytes(Utility.Serialize(bFolgeProdukt))
			stream.WriteBytes(Utility.Serialize(sLieferant))
			stream.WriteBytes(Utility.Serialize(sKey))
			stream.WriteBytes(Utility.Serialize(sBez))
			stream.WriteBytes(Utility.Serialize(sText))
			stream.WriteBytes(Utility.Serialize(sPreisGruppe))
			stream.WriteBytes(Utility.Serialize(sSortKz))
			stream.WriteBytes(Utility.Serialize(iAufbauArt))
			stream.WriteBytes(Utility.Serialize(eDicke))
			stream.WriteBytes(Utility.Serialize(iEigenschaften))
			stream.WriteBytes(Utility.Serialize(dUG))
			stream.WriteBytes(Utility.Serialize(dG))
			stream.WriteBytes(Utility.Serialize(dSC))
			stream.WriteBytes(Utility.Serialize(dTL))
			stream.WriteBytes(Utility.Serialize(dRL))
			stream.WriteBytes(Utility.Serialize(dRA))
			stream.WriteBytes(Utility.Serialize(dRW))
			stream.WriteBytes(Utility.Serialize(dPsi))
			stream.WriteBytes(Utility.Serialize(iWS))
			stream.WriteBytes(Utility.Serialize(sWSbez))
			stream.WriteBytes(Utility.Serialize(tGlas))
			stream.WriteBytes(Utility.Serialize(tSzr))
			' tRandVerbund is written before tPreise, matching the order Deserialize reads them.
			stream.WriteBytes(Utility.Serialize(tRandVerbund))
			stream.WriteBytes(Utility.Serialize(tPreise))
			stream.WriteBytes(Utility.Serialize(iChByte))
			stream.WriteBytes(Utility.Serialize(sPermittedBy))
			stream.WriteBytes(Utility.Serialize(sPermittedAt))

			' Finally convert the stream to a byte array
			result = stream.ToArray

		Finally
			stream.Flush()
			stream.Close()
		End Try

		' The result is only reached after stream.ToArray has run, so a successful call never
		' returns Nothing.
		Return result

	End Function

#End Region
End Class
End Namespace
