' Holds a short index, three 3-element short arrays and a FixedStringCollection, and can clone
' itself and round-trip through a byte array with ArchiveStream. Serialize, Deserialize and SizeOf
' all walk the fields in the order iIdx, iLage, iVerbArt, iVerbPtr, sEckvb. That shared order is
' the byte layout, so a field added or moved must change all three together. The arrays stay at
' three elements and are only ever copied into, while the collection is replaced by reference.
Imports Telbetra.Construction.Types

Namespace Types

	Public NotInheritable Class PruefeEckverbindung
		Implements ISimpleCloneable(Of PruefeEckverbindung), ITransformable

#Region "Constants"

		Private Const s_Version As Integer = 1

#End Region

#Region "Constructors"

		''' <summary>
		''' Only the parameterless constructor runs these Initialize calls. The byte-array
		''' constructor relies on the field initializers and then overwrites the values from the
		''' stream.
		''' </summary>
		Public Sub New()
			Utility.Initialize(iLage, CShort(0))
			Utility.Initialize(iVerbArt, CShort(0))
			Utility.Initialize(iVerbPtr, CShort(0))
		End Sub

		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

#End Region

#Region "Fields"

		Private m_iIdx As Short
		Private m_iLage(2) As Short
		Private m_iVerbArt(2) As Short
		Private m_iVerbPtr(2) As Short
		Private m_sEckvb As New Text.FixedStringCollection(2, 1)

#End Region

#Region "Properties"

		Public Property iIdx() As Short
			Get
				Return m_iIdx
			End Get
			Set(ByVal Value As Short)
				m_iIdx = Value
			End Set
		End Property

		''' <summary>
		''' The array setters accept only a non-null array of exactly three elements and copy it in.
		''' A caller that keeps its own array can change it afterwards without affecting this
		''' object.
		''' </summary>
		Public Property iLage() As Short()
			Get
				Return m_iLage
			End Get
			Set(ByVal Value As Short())
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				If m_iLage.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(Value, m_iLage, Value.Length)
			End Set
		End Property

		Public Property iVerbArt() As Short()
			Get
				Return m_iVerbArt
			End Get
			Set(ByVal Value As Short())
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				If m_iVerbArt.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(Value, m_iVerbArt, Value.Length)
			End Set
		End Property

		Public Property iVerbPtr() As Short()
			Get
				Return m_iVerbPtr
			End Get
			Set(ByVal Value As Short())
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				If m_iVerbPtr.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(Value, m_iVerbPtr, Value.Length)
			End Set
		End Property

		Public Property sEckvb() As Text.FixedStringCollection
			Get
				Return m_sEckvb
			End Get
			Set(ByVal Value As Text.FixedStringCollection)
				' Unlike the arrays, the collection is stored as given, so the caller and this
				' object share it afterwards. Clone calls sEckvb.Clone to avoid that sharing.
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				m_sEckvb = Value
			End Set
		End Property

#End Region

#Region "ctors() and finalizers"
#End Region

#Region "Private variables and methods"
#End Region

#Region "Methods"
#End Region

#Region "Base class method overrides"
#End Region

#Region "ITransformable"

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, Me.iIdx)
				Utility.Deserialize(stream, Me.iLage)
				Utility.Deserialize(stream, Me.iVerbArt)
				Utility.Deserialize(stream, Me.iVerbPtr)
				Utility.Deserialize(stream, Me.sEckvb)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

#End Region

#Region "ISimpleCloneable Members"

		Public Function Clone() As PruefeEckverbindung Implements ISimpleCloneable(Of PruefeEckverbindung).Clone
			Dim other As New PruefeEckverbindung()
			other.iIdx = Me.iIdx
			' Array.Copy into the new object's own arrays gives the clone separate storage. The
			' parameterless constructor has already allocated those arrays with three elements
			' each.
			Array.Copy(Me.iLage, other.iLage, Me.iLage.Length)
			Array.Copy(Me.iVerbArt, other.iVerbArt, Me.iVerbArt.Length)
			Array.Copy(Me.iVerbPtr, other.iVerbPtr, Me.iVerbPtr.Length)
			other.sEckvb = Me.sEckvb.Clone()
			Return other
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 _
				+ Utility.SizeOf(Me.iIdx) _
				+ Utility.SizeOf(Me.iLage) _
				+ Utility.SizeOf(Me.iVerbArt) _
				+ Utility.SizeOf(Me.iVerbPtr) _
				+ Utility.SizeOf(Me.sEckvb)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim result As Byte() = Nothing
			' The stream is created with the byte count from SizeOf, so that method must list
			' exactly the fields written here.
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
			Try
				stream.WriteBytes(Utility.Serialize(Me.iIdx))
				stream.WriteBytes(Utility.Serialize(Me.iLage))
				stream.WriteBytes(Utility.Serialize(Me.iVerbArt))
				stream.WriteBytes(Utility.Serialize(Me.iVerbPtr))
				stream.WriteBytes(Utility.Serialize(Me.sEckvb))
				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function

#End Region

	End Class

End Namespace
