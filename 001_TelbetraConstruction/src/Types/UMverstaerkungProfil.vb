' Holds a record of seven fields (two nested objects, an eight-element array and four plain bytes)
' and converts it to and from a byte array. Serialize sizes an ArchiveStream with SizeOf and
' writes the fields in declaration order. Deserialize, also used by the byte-array constructor,
' reads them back in that order, so that order is the binary layout. Clone creates a default
' instance and copies each field, cloning the nested objects and copying the array's elements into
' the clone's own array.
Imports Telbetra.Framework
Imports Telbetra.Framework.Formatting
Imports Telbetra.Framework.IO

Namespace Types
	Public NotInheritable Class UMverstaerkungProfil
		Implements ISimpleCloneable(Of UMverstaerkungProfil), ITransformable

#Region " Fields "

		Private m_iWas As New Byte2

		''' <summary>
		''' New Byte2(7) {} gives eight elements, indexes 0 to 7, each Nothing until the default
		''' constructor passes the array to Initialize.
		''' </summary>
		Private m_iId As Byte2() = New Byte2(7) {}

		Private m_iAufbauNr As New Byte2

		Private m_sWebVon As Byte

		Private m_sWebBis As Byte

		Private m_sSebVon As Byte

		Private m_sSebBis As Byte

#End Region

		Private Const s_Version As Integer = 1

#Region " Construction and Destruction "

		Public Sub New()
			Initialize(iId)
		End Sub

		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

#End Region

#Region " Interface "

		Public Property iWas As Byte2
			Get
				Return m_iWas
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_iWas = Value
				End If
			End Set
		End Property

		Public Property iId As Byte2()
			Get
				Return m_iId
			End Get
			Set
				' An eight-element value is copied into the existing array; a nine-element value
				' throws ArgumentOutOfRangeException, so the array always has eight entries.
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				ElseIf (m_iId.Length <> Value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(Value, m_iId, Value.Length)
				End If
			End Set
		End Property

		Public Property iAufbauNr As Byte2
			Get
				Return m_iAufbauNr
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_iAufbauNr = Value
				End If
			End Set
		End Property

		''' <summary>
		''' The four byte properties accept any value, and the setters do not compare them with one
		''' another.
		''' </summary>
		Public Property sWebVon As Byte
			Get
				Return m_sWebVon
			End Get
			Set
				m_sWebVon = Value
			End Set
		End Property

		Public Property sWebBis As Byte
			Get
				Return m_sWebBis
			End Get
			Set
				m_sWebBis = Value
			End Set
		End Property

		Public Property sSebVon As Byte
			Get
				Return m_sSebVon
			End Get
			Set
				m_sSebVon = Value
			End Set
		End Property

		Public Property sSebBis As Byte
			Get
				Return m_sSebBis
			End Get
			Set
				m_sSebBis = Value
			End Set
		End Property

#End Region

#Region " ITransformable Interface "

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New ArchiveStream(transformation)
			Try
				' The reads must follow the write order in Serialize; moving any line shifts every
				' field after it.
				Utility.Deserialize(stream, iWas)
				Utility.Deserialize(stream, iId)
				Utility.Deserialize(stream, iAufbauNr)
				Utility.Deserialize(stream, sWebVon)
				Utility.Deserialize(stream, sWebBis)
				Utility.Deserialize(stream, sSebVon)
				Utility.Deserialize(stream, sSebBis)
			Finally
				' Runs on both success and failure, so the stream is closed even on short input,
				' and the exception still propagates.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' The sum of the seven fields' sizes, which Serialize uses as the stream capacity; a
			' field added to one list must be added to the other.
			Return 0 + Utility.SizeOf(iWas) + Utility.SizeOf(iId) + Utility.SizeOf(iAufbauNr) + Utility.SizeOf(sWebVon) + Utility.SizeOf(sWebBis) + Utility.SizeOf(sSebVon) + Utility.SizeOf(sSebBis)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim stream As New ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(iWas))
				stream.WriteBytes(Utility.Serialize(iId))
				stream.WriteBytes(Utility.Serialize(iAufbauNr))
				stream.WriteBytes(Utility.Serialize(sWebVon))
				stream.WriteBytes(Utility.Serialize(sWebBis))
				stream.WriteBytes(Utility.Serialize(sSebVon))
				stream.WriteBytes(Utility.Serialize(sSebBis))
				' Captured only after all writes succeed and before Finally closes the stream.
				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function
#End Region

#Region " ISimpleCloneable Interface "

		Public Function Clone() As UMverstaerkungProfil Implements ISimpleCloneable(Of UMverstaerkungProfil).Clone
			Dim value As New UMverstaerkungProfil
			value.iWas = iWas.Clone
			' The clone owns an eight-element array from its constructor; Utility.Clone fills it
			' so the two instances do not share the array.
			Utility.Clone(iId, value.iId)
			value.iAufbauNr = iAufbauNr.Clone
			value.sWebVon = sWebVon
			value.sWebBis = sWebBis
			value.sSebVon = sSebVon
			value.sSebBis = sSebBis
			Return value
		End Function

#End Region

	End Class
End Namespace
