' Holds a yLage and a yArt value as plain Bytes, a three-element eMass array and an sText value,
' and converts them to bytes and back. SizeOf sizes the stream that Serialize fills in the order
' yLage, yArt, eMass, sText, and Deserialize reads the fields back in that order. Clone copies the
' two Bytes by assignment, fills the clone's own eMass through Utility.Clone, and clones sText.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
	Public NotInheritable Class UMnutfalz
		Implements ISimpleCloneable(Of UMnutfalz), ITransformable

		Public Sub New()
			Utility.Initialize(eMass)
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		''' <summary>
		''' Byte is a value type. It starts at 0 and cannot be Nothing, so this setter needs no null
		''' check.
		''' </summary>
		Private m_yLage As Byte
		Public Property yLage() As Byte
			Get
				Return m_yLage
			End Get
			Set(ByVal value As Byte)
				m_yLage = value
			End Set
		End Property

		Private m_yArt As Byte
		Public Property yArt() As Byte
			Get
				Return m_yArt
			End Get
			Set(ByVal value As Byte)
				m_yArt = value
			End Set
		End Property

		''' <summary>
		''' An upper bound of 2 gives three elements, and the setter accepts only that length.
		''' </summary>
		Private m_eMass(2) As Byte4
		''' <summary>
		'''  Nutfalzmaße
		''' </summary>
		Public Property eMass() As Byte4()
			Get
				Return m_eMass
			End Get
			Set(ByVal value() As Byte4)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (m_eMass.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				' Element references are copied into the existing array, so the array object is
				' never replaced.
				System.Array.Copy(value, m_eMass, value.Length)
			End Set
		End Property

		Private m_sText As New Byte20
		''' <summary>
		'''  Kommentar
		''' </summary>
		Public Property sText() As Byte20
			Get
				Return m_sText
			End Get
			Set(ByVal value As Byte20)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_sText = value
			End Set
		End Property

		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim iArchiveStream As ArchiveStream = New ArchiveStream(transformation)
			Try
				' The reading order matches Serialize: the two Bytes first, then eMass, then
				' sText.
				Utility.Deserialize(iArchiveStream, yLage)
				Utility.Deserialize(iArchiveStream, yArt)
				Utility.Deserialize(iArchiveStream, eMass)
				Utility.Deserialize(iArchiveStream, sText)
			Finally
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
		End Sub

		Public Function Clone() As UMnutfalz Implements ISimpleCloneable(Of UMnutfalz).Clone
			Dim iClone As UMnutfalz = New UMnutfalz()
			' Byte values are copied by plain assignment, so no Clone call is needed.
			iClone.yLage = Me.yLage
			iClone.yArt = Me.yArt
			' The default constructor has prepared eMass, so Utility.Clone has a target array to
			' fill.
			Utility.Clone(Me.eMass, iClone.eMass)
			iClone.sText = Me.sText.Clone()
			Return iClone
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' The two plain Bytes are passed to Utility.SizeOf just like the object fields.
			Return _
				 (0) _
				+Utility.SizeOf(yLage) _
				+Utility.SizeOf(yArt) _
				+Utility.SizeOf(eMass) _
				+Utility.SizeOf(sText)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream size comes from SizeOf, so a new field must be added to SizeOf, Serialize
			' and Deserialize at the same position.
			Dim iArchiveStream As ArchiveStream = New ArchiveStream(SizeOf())
			Dim serialized() As Byte = Nothing
			Try
				iArchiveStream.WriteBytes(Utility.Serialize(yLage))
				iArchiveStream.WriteBytes(Utility.Serialize(yArt))
				iArchiveStream.WriteBytes(Utility.Serialize(eMass))
				iArchiveStream.WriteBytes(Utility.Serialize(sText))
				serialized = iArchiveStream.ToArray()
			Finally
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
			Return serialized
		End Function
	End Class
End Namespace
