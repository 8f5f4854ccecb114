' Keeps an eax and an eay value with a Byte4 eingabe value and converts the three to bytes and
' back. Serialize creates a stream sized by SizeOf and writes eax, eay and eingabe in that order.
' Deserialize reads the same three fields in the same order, so the field order is the byte
' layout. Clone builds a new instance and sets each property to a clone of the current value, so
' the copy does not share field objects with the source.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
	''' <summary>
	'''  Lufteingabe mit Vorzeichen
	''' </summary>
	Public NotInheritable Class UMlufteingabeX
		Implements ISimpleCloneable(Of UMlufteingabeX), ITransformable

		Public Sub New()
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		Private m_eax As New Byte2
		''' <summary>
		'''  x-Position
		''' </summary>
		Public Property eax() As Byte2
			Get
				Return m_eax
			End Get
			Set(ByVal value As Byte2)
				' Nothing is rejected with ArgumentNullException, so each field keeps an instance.
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_eax = value
			End Set
		End Property

		Private m_eay As New Byte2
		''' <summary>
		'''  y-Position
		''' </summary>
		Public Property eay() As Byte2
			Get
				Return m_eay
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_eay = value
			End Set
		End Property

		Private m_eingabe As New Byte4
		''' <summary>
		'''  Eingabewert
		''' </summary>
		Public Property eingabe() As Byte4
			Get
				Return m_eingabe
			End Get
			Set(ByVal value As Byte4)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_eingabe = value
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
				' The order eax, eay, eingabe mirrors Serialize, so changing one method means
				' changing the other.
				Utility.Deserialize(iArchiveStream, eax)
				Utility.Deserialize(iArchiveStream, eay)
				Utility.Deserialize(iArchiveStream, eingabe)
			Finally
				' Flush and Close are in Finally, so the stream is released even when a read
				' throws.
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
		End Sub

		Public Function Clone() As UMlufteingabeX Implements ISimpleCloneable(Of UMlufteingabeX).Clone
			' The initializer replaces the default instances of the new object with clones of this
			' object's values.
			Return New UMlufteingabeX() With { _
						.eax = Me.eax.Clone(), _
						.eay = Me.eay.Clone(), _
						.eingabe = Me.eingabe.Clone()}
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return _
				 (0) _
				+Utility.SizeOf(eax) _
				+Utility.SizeOf(eay) _
				+Utility.SizeOf(eingabe)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' SizeOf gives the stream its size, so a field added here must also be added to SizeOf
			' and Deserialize at the same position.
			Dim iArchiveStream As ArchiveStream = New ArchiveStream(SizeOf())
			Dim serialized() As Byte = Nothing
			Try
				iArchiveStream.WriteBytes(Utility.Serialize(eax))
				iArchiveStream.WriteBytes(Utility.Serialize(eay))
				iArchiveStream.WriteBytes(Utility.Serialize(eingabe))
				serialized = iArchiveStream.ToArray()
			Finally
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
			Return serialized
		End Function
	End Class
End Namespace
