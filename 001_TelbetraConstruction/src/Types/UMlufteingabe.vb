' Holds an eingabe value with an eax and an eay value and turns the three into a byte array and
' back through ArchiveStream and Utility. SizeOf adds up the field sizes so that Serialize can
' create its stream at the right size. Serialize then writes eax, eay and eingabe in that order,
' and Deserialize reads them back in the same order. Clone gives the copy its own field instances
' by cloning each one.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
	''' <summary>
	'''  Lufteingabe
	''' </summary>
	Public NotInheritable Class UMlufteingabe
		Implements ISimpleCloneable(Of UMlufteingabe), ITransformable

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
				' The setters refuse Nothing, so a caller cannot clear a field that Serialize,
				' SizeOf and Clone use.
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

		Private m_eingabe As New Byte4S
		''' <summary>
		'''  Eingabewert
		''' </summary>
		Public Property eingabe() As Byte4S
			Get
				Return m_eingabe
			End Get
			Set(ByVal value As Byte4S)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_eingabe = value
			End Set
		End Property

		Private Const s_Version As Integer = 1

		''' <summary>
		''' Version is a constant, and Serialize writes only the three fields, not this number.
		''' </summary>
		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim iArchiveStream As ArchiveStream = New ArchiveStream(transformation)
			Try
				' The reading order must match the writing order in Serialize, because the stream
				' is consumed field by field.
				Utility.Deserialize(iArchiveStream, eax)
				Utility.Deserialize(iArchiveStream, eay)
				Utility.Deserialize(iArchiveStream, eingabe)
			Finally
				' This runs after a good read and after a failed one, so the stream is closed
				' before any exception leaves the method.
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
		End Sub

		Public Function Clone() As UMlufteingabe Implements ISimpleCloneable(Of UMlufteingabe).Clone
			Return New UMlufteingabe() With { _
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
			' The stream takes its size from SizeOf, so SizeOf must list exactly the fields
			' written below.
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
