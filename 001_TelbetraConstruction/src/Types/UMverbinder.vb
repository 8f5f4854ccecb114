' Holds a record of seven fields (a nested object, a nine-element array, two Byte20 objects, two
' plain bytes and a Byte4) and converts it to and from a byte array. Serialize sizes an
' ArchiveStream with SizeOf and writes the fields in declaration order. Deserialize, which the
' byte-array constructor calls, reads them back in that order, so the order is the layout. Clone
' starts from a default instance and copies each field, cloning the nested objects.
Imports Telbetra.Framework
Imports Telbetra.Framework.Formatting
Imports Telbetra.Framework.IO

Namespace Types
	Public NotInheritable Class UMverbinder
		Implements ISimpleCloneable(Of UMverbinder), ITransformable

#Region " Fields "

		Private m_iWas As New Byte2

		''' <summary>
		''' New Byte2(8) {} gives nine elements, indexes 0 to 8, each Nothing until Initialize runs
		''' in the default constructor.
		''' </summary>
		Private m_iId As Byte2() = New Byte2(8) {}

		Private m_sVbKz As New Byte20

		Private m_sVbVarProf As New Byte20

		Private m_yArt As Byte

		Private m_yLage As Byte

		Private m_eLg As New Byte4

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
				' The length stays nine: a nine-element value is copied into the existing array,
				' while an eight-element value throws ArgumentOutOfRangeException. The getter
				' exposes the live array.
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				ElseIf (m_iId.Length <> Value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(Value, m_iId, Value.Length)
				End If
			End Set
		End Property

		Public Property sVbKz As Byte20
			Get
				Return m_sVbKz
			End Get
			Set
				' Stores the caller's reference rather than a copy; only Nothing is refused.
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_sVbKz = Value
				End If
			End Set
		End Property

		Public Property sVbVarProf As Byte20
			Get
				Return m_sVbVarProf
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_sVbVarProf = Value
				End If
			End Set
		End Property

		''' <summary>
		''' yArt and yLage accept any byte; there is no range check.
		''' </summary>
		Public Property yArt As Byte
			Get
				Return m_yArt
			End Get
			Set
				m_yArt = Value
			End Set
		End Property

		Public Property yLage As Byte
			Get
				Return m_yLage
			End Get
			Set
				m_yLage = Value
			End Set
		End Property

		Public Property eLg As Byte4
			Get
				Return m_eLg
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_eLg = Value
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

		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New ArchiveStream(transformation)
			Try
				' This sequence must mirror Serialize exactly, since each read picks up where the
				' previous one stopped.
				Utility.Deserialize(stream, iWas)
				Utility.Deserialize(stream, iId)
				Utility.Deserialize(stream, sVbKz)
				Utility.Deserialize(stream, sVbVarProf)
				Utility.Deserialize(stream, yArt)
				Utility.Deserialize(stream, yLage)
				Utility.Deserialize(stream, eLg)
			Finally
				' Runs even when a read throws, so the stream is always closed and the exception
				' still reaches the caller.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' The seven field sizes are summed here and used by Serialize as the stream capacity,
			' so the two field lists must stay in step.
			Return 0 + Utility.SizeOf(iWas) + Utility.SizeOf(iId) + Utility.SizeOf(sVbKz) + Utility.SizeOf(sVbVarProf) + Utility.SizeOf(yArt) + Utility.SizeOf(yLage) + Utility.SizeOf(eLg)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim stream As New ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(iWas))
				stream.WriteBytes(Utility.Serialize(iId))
				stream.WriteBytes(Utility.Serialize(sVbKz))
				stream.WriteBytes(Utility.Serialize(sVbVarProf))
				stream.WriteBytes(Utility.Serialize(yArt))
				stream.WriteBytes(Utility.Serialize(yLage))
				stream.WriteBytes(Utility.Serialize(eLg))
				' Set only after every write succeeds; a failing write propagates its exception
				' once Finally has closed the stream.
				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function
#End Region

#Region " ISimpleCloneable Interface "

		Public Function Clone() As UMverbinder Implements ISimpleCloneable(Of UMverbinder).Clone
			Dim value As New UMverbinder
			value.iWas = iWas.Clone
			' Copies into the clone's own nine-element array, which was created by its
			' constructor, so the two instances never share it.
			Utility.Clone(iId, value.iId)
			value.sVbKz = sVbKz.Clone
			value.sVbVarProf = sVbVarProf.Clone
			value.yArt = yArt
			value.yLage = yLage
			value.eLg = eLg.Clone
			Return value
		End Function

#End Region

	End Class
End Namespace
