' Holds a record of nine fields (two plain bytes, a five-element array and six nested objects) and
' converts it to and from a byte array. Serialize presizes an ArchiveStream with SizeOf and writes
' the fields in declaration order. Deserialize, also called by the byte-array constructor, reads
' them in that same order, so that order defines the binary layout. Version reports a constant,
' but Serialize does not write it into the bytes. Clone builds a default instance and copies each
' field, calling Clone on the nested objects so the copy shares none of them.
Imports Telbetra.Framework
Imports Telbetra.Framework.Formatting
Imports Telbetra.Framework.IO

Namespace Types
	Public NotInheritable Class UMutlg
		Implements ISimpleCloneable(Of UMutlg), ITransformable

#Region " Fields "

		Private m_kennung As Byte

		''' <summary>
		''' New Byte2(4) {} gives five elements, indexes 0 to 4, all Nothing until Initialize runs
		''' in the default constructor.
		''' </summary>
		Private m_bldrnr As Byte2() = New Byte2(4) {}

		Private m_eax As New Byte2

		Private m_eay As New Byte2

		Private m_sperre As Byte

		Private m_eingabe As New Byte6

		Private m_wert As New Byte4

		Private m_koord1 As New Byte2

		Private m_koord2 As New Byte2

#End Region

		Private Const s_Version As Integer = 1

#Region " Construction and Destruction "

		Public Sub New()
			Initialize(bldrnr)
		End Sub

		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

#End Region

#Region " Interface "

		Public Property kennung As Byte
			Get
				Return m_kennung
			End Get
			Set
				m_kennung = Value
			End Set
		End Property

		Public Property bldrnr As Byte2()
			Get
				Return m_bldrnr
			End Get
			Set
				' The length is fixed at five. A five-element value has its element references
				' copied into the existing array, while a four- or six-element value throws
				' ArgumentOutOfRangeException.
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				ElseIf (m_bldrnr.Length <> Value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(Value, m_bldrnr, Value.Length)
				End If
			End Set
		End Property

		Public Property eax As Byte2
			Get
				Return m_eax
			End Get
			Set
				' Nested objects are stored by reference, so later changes made through the
				' caller's reference show up here; the setter refuses only Nothing.
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_eax = Value
				End If
			End Set
		End Property

		Public Property eay As Byte2
			Get
				Return m_eay
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_eay = Value
				End If
			End Set
		End Property

		Public Property sperre As Byte
			Get
				Return m_sperre
			End Get
			Set
				m_sperre = Value
			End Set
		End Property

		Public Property eingabe As Byte6
			Get
				Return m_eingabe
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_eingabe = Value
				End If
			End Set
		End Property

		Public Property wert As Byte4
			Get
				Return m_wert
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_wert = Value
				End If
			End Set
		End Property

		Public Property koord1 As Byte2
			Get
				Return m_koord1
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_koord1 = Value
				End If
			End Set
		End Property

		Public Property koord2 As Byte2
			Get
				Return m_koord2
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_koord2 = Value
				End If
			End Set
		End Property

#End Region

#Region " ITransformable Interface "

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' The field order here must match Serialize exactly; inserting or moving a field changes
		''' the layout and misreads every field after it.
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, kennung)
				Utility.Deserialize(stream, bldrnr)
				Utility.Deserialize(stream, eax)
				Utility.Deserialize(stream, eay)
				Utility.Deserialize(stream, sperre)
				Utility.Deserialize(stream, eingabe)
				Utility.Deserialize(stream, wert)
				Utility.Deserialize(stream, koord1)
				Utility.Deserialize(stream, koord2)
			Finally
				' Runs on success and on failure, so a truncated input still closes the stream
				' before the exception leaves.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Each field's serialized size is summed here; Serialize uses the total as the stream
			' capacity, so a field added there must be added here too.
			Return 0 + Utility.SizeOf(kennung) + Utility.SizeOf(bldrnr) + Utility.SizeOf(eax) + Utility.SizeOf(eay) + Utility.SizeOf(sperre) + Utility.SizeOf(eingabe) + Utility.SizeOf(wert) + Utility.SizeOf(koord1) + Utility.SizeOf(koord2)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim stream As New ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(kennung))
				stream.WriteBytes(Utility.Serialize(bldrnr))
				stream.WriteBytes(Utility.Serialize(eax))
				stream.WriteBytes(Utility.Serialize(eay))
				stream.WriteBytes(Utility.Serialize(sperre))
				stream.WriteBytes(Utility.Serialize(eingabe))
				stream.WriteBytes(Utility.Serialize(wert))
				stream.WriteBytes(Utility.Serialize(koord1))
				stream.WriteBytes(Utility.Serialize(koord2))
				' Taken before Finally closes the stream; a failing write leaves result
				' unassigned, and the exception propagates instead.
				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function
#End Region

#Region " ISimpleCloneable Interface "

		Public Function Clone() As UMutlg Implements ISimpleCloneable(Of UMutlg).Clone
			Dim value As New UMutlg
			value.kennung = kennung
			' The clone's bldrnr array was created by its own constructor; Utility.Clone fills it
			' from this one rather than sharing the array.
			Utility.Clone(bldrnr, value.bldrnr)
			value.eax = eax.Clone
			value.eay = eay.Clone
			value.sperre = sperre
			value.eingabe = eingabe.Clone
			value.wert = wert.Clone
			value.koord1 = koord1.Clone
			value.koord2 = koord2.Clone
			Return value
		End Function

#End Region

	End Class
End Namespace
