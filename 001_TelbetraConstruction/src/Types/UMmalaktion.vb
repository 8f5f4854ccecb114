' Bundles an aktion value, a six-element koord array, mpx, mpy and radius, a four-element raster
' array, and startwinkel and endwinkel, and turns them into bytes and back. Serialize, Deserialize
' and SizeOf all walk the fields in the same order, aktion first and endwinkel last, and that
' order is the byte layout. The default constructor prepares the two arrays. Clone relies on that
' constructor so that its target arrays exist before values are copied in. Deserialize can read
' either a whole array or a given section of one.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
	''' <summary>
	'''  Malaktion 
	''' </summary>
	Public NotInheritable Class UMmalaktion
		Implements ISimpleCloneable(Of UMmalaktion), ITransformable

		Public Sub New()
			' Arrays declared with an upper bound start with Nothing in every slot, and
			' Utility.Initialize is run on both arrays here. Clone depends on this when it fills
			' the arrays of a fresh instance.
			Utility.Initialize(koord)
			Utility.Initialize(raster)
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		Private m_aktion As New Byte2
		''' <summary>
		'''  Maltechnik
		''' </summary>
		Public Property aktion() As Byte2
			Get
				Return m_aktion
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_aktion = value
			End Set
		End Property

		''' <summary>
		''' An upper bound of 5 declares six elements, and the setter keeps that length fixed.
		''' </summary>
		Private m_koord(5) As Byte4
		''' <summary>
		'''  Koordinaten
		''' </summary>
		Public Property koord() As Byte4()
			Get
				' The internal array is returned as it is, so a caller can change its elements in
				' place.
				Return m_koord
			End Get
			Set(ByVal value() As Byte4)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' The array must have exactly six elements, or the setter throws. The elements are
				' copied into the existing array, so the array object never changes. Array.Copy
				' copies references, so the elements end up shared with the caller's array.
				If (m_koord.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				System.Array.Copy(value, m_koord, value.Length)
			End Set
		End Property

		Private m_mpx As New Byte2
		''' <summary>
		'''  Mittelpunkt X
		''' </summary>
		Public Property mpx() As Byte2
			Get
				Return m_mpx
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_mpx = value
			End Set
		End Property

		Private m_mpy As New Byte2
		''' <summary>
		'''  Mittelpunkt Y
		''' </summary>
		Public Property mpy() As Byte2
			Get
				Return m_mpy
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_mpy = value
			End Set
		End Property

		Private m_radius As New Byte2
		''' <summary>
		'''  Radius
		''' </summary>
		Public Property radius() As Byte2
			Get
				Return m_radius
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_radius = value
			End Set
		End Property

		''' <summary>
		''' An upper bound of 3 declares four elements, so the raster setter accepts only a
		''' four-element array.
		''' </summary>
		Private m_raster(3) As Byte2
		''' <summary>
		'''  Rasterparameter
		''' </summary>
		Public Property raster() As Byte2()
			Get
				Return m_raster
			End Get
			Set(ByVal value() As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (m_raster.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				System.Array.Copy(value, m_raster, value.Length)
			End Set
		End Property

		Private m_startwinkel As New Byte2
		''' <summary>
		'''  Startwinkel
		''' </summary>
		Public Property startwinkel() As Byte2
			Get
				Return m_startwinkel
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_startwinkel = value
			End Set
		End Property

		Private m_endwinkel As New Byte2
		''' <summary>
		'''  Endwinkel
		''' </summary>
		Public Property endwinkel() As Byte2
			Get
				Return m_endwinkel
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_endwinkel = value
			End Set
		End Property

		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			' The whole array is read from offset 0 to its full length. A Nothing array fails at
			' .Length before any stream is created.
			Deserialize(transformation, 0, transformation.Length)
		End Sub

		Public Sub Deserialize(ByVal transformation() As Byte, ByVal index As Integer, ByVal length As Integer)
			' Index and length go to the stream, so this overload can read from a section of a
			' larger buffer instead of a whole array.
			Dim iArchiveStream As ArchiveStream = New ArchiveStream(transformation, index, length)
			Try
				' The order is aktion, koord, mpx, mpy, radius, raster, startwinkel, endwinkel,
				' exactly as Serialize writes it.
				Utility.Deserialize(iArchiveStream, aktion)
				Utility.Deserialize(iArchiveStream, koord)
				Utility.Deserialize(iArchiveStream, mpx)
				Utility.Deserialize(iArchiveStream, mpy)
				Utility.Deserialize(iArchiveStream, radius)
				Utility.Deserialize(iArchiveStream, raster)
				Utility.Deserialize(iArchiveStream, startwinkel)
				Utility.Deserialize(iArchiveStream, endwinkel)
			Finally
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
		End Sub

		Public Function Clone() As UMmalaktion Implements ISimpleCloneable(Of UMmalaktion).Clone
			' The default constructor runs first, so the clone's koord and raster arrays already
			' exist when Utility.Clone fills them.
			Dim iClone As UMmalaktion = New UMmalaktion()
			iClone.aktion = Me.aktion.Clone()
			' The arrays go through Utility.Clone into the clone's own arrays, not through the
			' setter, whose Array.Copy would share element references.
			Utility.Clone(Me.koord, iClone.koord)
			iClone.mpx = Me.mpx.Clone()
			iClone.mpy = Me.mpy.Clone()
			iClone.radius = Me.radius.Clone()
			Utility.Clone(Me.raster, iClone.raster)
			iClone.startwinkel = Me.startwinkel.Clone()
			iClone.endwinkel = Me.endwinkel.Clone()
			Return iClone
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' This is the sum of the eight field sizes, with the array terms covering the
			' six-element koord and the four-element raster.
			Return _
				 (0) _
				+Utility.SizeOf(aktion) _
				+Utility.SizeOf(koord) _
				+Utility.SizeOf(mpx) _
				+Utility.SizeOf(mpy) _
				+Utility.SizeOf(radius) _
				+Utility.SizeOf(raster) _
				+Utility.SizeOf(startwinkel) _
				+Utility.SizeOf(endwinkel)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is created with SizeOf's total, so SizeOf and the writes below must name
			' the same fields.
			Dim iArchiveStream As ArchiveStream = New ArchiveStream(SizeOf())
			Dim serialized() As Byte = Nothing
			Try
				iArchiveStream.WriteBytes(Utility.Serialize(aktion))
				iArchiveStream.WriteBytes(Utility.Serialize(koord))
				iArchiveStream.WriteBytes(Utility.Serialize(mpx))
				iArchiveStream.WriteBytes(Utility.Serialize(mpy))
				iArchiveStream.WriteBytes(Utility.Serialize(radius))
				iArchiveStream.WriteBytes(Utility.Serialize(raster))
				iArchiveStream.WriteBytes(Utility.Serialize(startwinkel))
				iArchiveStream.WriteBytes(Utility.Serialize(endwinkel))
				serialized = iArchiveStream.ToArray()
			Finally
				' Finally closes the stream whether or not a write throws.
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
			Return serialized
		End Function
	End Class
End Namespace
