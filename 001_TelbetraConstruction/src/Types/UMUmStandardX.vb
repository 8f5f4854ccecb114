' Holds one record of five fields (two nested objects, two fixed-length arrays and a byte) and
' converts it to and from a byte array. Serialize sizes an ArchiveStream with SizeOf and writes
' each field in a fixed order. Deserialize, which the byte-array constructor also uses, reads the
' fields back in that same order, so that order is the binary layout and the two methods must
' change together. Clone starts from a default instance and copies every field into it, so the
' copy shares no nested object or array.
Imports Telbetra.Framework
Imports Telbetra.Framework.Formatting
Imports Telbetra.Framework.IO

Namespace Types
	Public NotInheritable Class UMUmStandardX
		Implements ISimpleCloneable(Of UMUmStandardX), ITransformable

#Region " Fields "

		Private m_tFuEin As New UMfuellungsEingabeX

		''' <summary>
		''' New Byte2(1) {} gives two elements, indexes 0 and 1, each Nothing until Initialize runs
		''' in the default constructor; the iSzr setter keeps this length fixed.
		''' </summary>
		Private m_iSzr As Byte2() = New Byte2(1) {}

		Private m_sSonder As Byte6X() = New Byte6X(1) {}

		Private m_tSprosse As New UMfuellungsEingabeZusatzX

		Private m_sStrukSch As Byte

#End Region

		Private Const s_Version As Integer = 1

#Region " Construction and Destruction "

		Public Sub New()
			' Both arrays start with Nothing elements, so they are passed to Initialize before the
			' instance is handed out.
			Initialize(iSzr)
			Initialize(sSonder)
		End Sub

		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

#End Region

#Region " Interface "

		Public Property tFuEin As UMfuellungsEingabeX
			Get
				Return m_tFuEin
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_tFuEin = Value
				End If
			End Set
		End Property

		Public Property iSzr As Byte2()
			Get
				Return m_iSzr
			End Get
			Set
				' The array itself is never replaced: a two-element value has its element
				' references copied in, while a three-element value throws
				' ArgumentOutOfRangeException. The getter returns the live array, so callers can
				' change its elements directly.
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				ElseIf (m_iSzr.Length <> Value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(Value, m_iSzr, Value.Length)
				End If
			End Set
		End Property

		Public Property sSonder As Byte6X()
			Get
				Return m_sSonder
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				ElseIf (m_sSonder.Length <> Value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(Value, m_sSonder, Value.Length)
				End If
			End Set
		End Property

		Public Property tSprosse As UMfuellungsEingabeZusatzX
			Get
				Return m_tSprosse
			End Get
			Set
				If (Value Is Nothing) Then
					Throw New ArgumentNullException("value")
				Else
					m_tSprosse = Value
				End If
			End Set
		End Property

		Public Property sStrukSch As Byte
			Get
				Return m_sStrukSch
			End Get
			Set
				m_sStrukSch = Value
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
				' The read order must match the write order in Serialize; a mismatch shifts every
				' later field.
				Utility.Deserialize(stream, tFuEin)
				Utility.Deserialize(stream, iSzr)
				Utility.Deserialize(stream, sSonder)
				Utility.Deserialize(stream, tSprosse)
				Utility.Deserialize(stream, sStrukSch)
			Finally
				' Runs whether the reads succeed or throw, so malformed input still closes the
				' stream, and the exception still reaches the caller.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 + Utility.SizeOf(tFuEin) + Utility.SizeOf(iSzr) + Utility.SizeOf(sSonder) + Utility.SizeOf(tSprosse) + Utility.SizeOf(sStrukSch)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim stream As New ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(tFuEin))
				stream.WriteBytes(Utility.Serialize(iSzr))
				stream.WriteBytes(Utility.Serialize(sSonder))
				stream.WriteBytes(Utility.Serialize(tSprosse))
				stream.WriteBytes(Utility.Serialize(sStrukSch))
				' Captured before the Finally block closes the stream; if any write throws, no
				' result is returned and the exception propagates.
				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function
#End Region

#Region " ISimpleCloneable Interface "

		Public Function Clone() As UMUmStandardX Implements ISimpleCloneable(Of UMUmStandardX).Clone
			Dim value As New UMUmStandardX
			value.tFuEin = tFuEin.Clone
			' The new instance already owns a two-element array from its constructor, so
			' Utility.Clone fills that array instead of sharing this one.
			Utility.Clone(iSzr, value.iSzr)
			Utility.Clone(sSonder, value.sSonder)
			value.tSprosse = tSprosse.Clone
			value.sStrukSch = sStrukSch
			Return value
		End Function

#End Region

	End Class
End Namespace
