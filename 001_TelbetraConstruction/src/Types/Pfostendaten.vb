' Holds a record made of three-element Single and Short arrays plus scalar flags and codes, and
' converts it to and from a byte array through ITransformable. Serialize creates an ArchiveStream
' from the total that SizeOf reports, then writes each field in a fixed order. Deserialize reads
' the same fields back in that same order, so all three methods must list the fields identically.
' The arrays are created once per instance, and their setters copy contents in instead of
' replacing the array.
Imports Telbetra.Framework.IO

Namespace Types

	Public NotInheritable Class Pfostendaten
		Implements ISimpleCloneable(Of Pfostendaten), ITransformable

#Region "Private Values"

		''' <summary>
		''' An upper bound of 2 in New Single(2) gives three elements, and every array setter
		''' requires exactly that length.
		''' </summary>
		Dim m_ePx As Single() = New Single(2) {}
		Dim m_ePy As Single() = New Single(2) {}
		Dim m_iAnsSnr As Short() = New Short(2) {}
		Dim m_iKorrSeite As Short
		Dim m_iVerbPtr As Short
		Dim m_iLageSeiteInEcke As Short
		Dim m_bOfwGr180 As Boolean
		Dim m_bDurch As Boolean
		Dim m_bSonder As Boolean
		Dim m_sVerbArt As Char
		Dim m_iVerbTyp As Byte

		''' <summary>
		''' Reported through Version. The byte layout itself comes only from the field order in
		''' Serialize and Deserialize, so this number does not change when that order changes.
		''' </summary>
		Private Const s_Version As Integer = 1

#End Region

#Region "Public properties"

		Public Property ePx As Single()
			Get
				Return m_ePx
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If
				' A length other than three is refused rather than resized. Valid input is copied
				' element by element into the existing array, so a reference obtained earlier from
				' the getter sees the new values.
				If m_ePx.Length <> value.Length Then
					Throw New System.ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, m_ePx, value.Length)
			End Set
		End Property
		Public Property ePy As Single()
			Get
				Return m_ePy
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If
				If m_ePy.Length <> value.Length Then
					Throw New System.ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, m_ePy, value.Length)
			End Set
		End Property
		Public Property iAnsSnr As Short()
			Get
				Return m_iAnsSnr
			End Get
			Set(value As Short())
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If
				If m_iAnsSnr.Length <> value.Length Then
					Throw New System.ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, m_iAnsSnr, value.Length)
			End Set
		End Property

		Public Property iKorrSeite As Short
			Get
				Return m_iKorrSeite
			End Get
			Set(value As Short)
				m_iKorrSeite = value
			End Set
		End Property
		Public Property iVerbPtr As Short
			Get
				Return m_iVerbPtr
			End Get
			Set(value As Short)
				m_iVerbPtr = value
			End Set
		End Property
		Public Property iLageSeiteInEcke As Short
			Get
				Return m_iLageSeiteInEcke
			End Get
			Set(value As Short)
				m_iLageSeiteInEcke = value
			End Set
		End Property
		Public Property bOfwGr180 As Boolean
			Get
				Return m_bOfwGr180
			End Get
			Set(value As Boolean)
				m_bOfwGr180 = value
			End Set
		End Property
		Public Property bDurch As Boolean
			Get
				Return m_bDurch
			End Get
			Set(value As Boolean)
				m_bDurch = value
			End Set
		End Property
		Public Property bSonder As Boolean
			Get
				Return m_bSonder
			End Get
			Set(value As Boolean)
				m_bSonder = value
			End Set
		End Property
		Public Property sVerbArt As Char
			Get
				Return m_sVerbArt
			End Get
			Set(value As Char)
				m_sVerbArt = value
			End Set
		End Property
		Public Property iVerbTyp As Byte
			Get
				Return m_iVerbTyp
			End Get
			Set(value As Byte)
				m_iVerbTyp = value
			End Set
		End Property

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

#End Region

#Region "Public Methods"

		''' <summary>
		''' The arrays already exist from the field initializers, which run before this body, and
		''' these calls set every element to zero.
		''' </summary>
		Public Sub New()
			Utility.Initialize(Of Single)(ePx, 0.0F)
			Utility.Initialize(Of Single)(ePy, 0.0F)
			Utility.Initialize(Of Short)(iAnsSnr, 0S)
		End Sub
		''' <summary>
		''' Field initializers run before this body as well, so the three arrays exist with three
		''' elements when Deserialize is called.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub


		''' <summary>
		''' Reads the three arrays first and then the eight scalars, matching the write order in
		''' Serialize. The stream is flushed and closed in Finally whether reading completes or
		''' throws.
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim ms As New ArchiveStream(transformation)
			Try
				Utility.Deserialize(Of Single)(ms, ePx)
				Utility.Deserialize(Of Single)(ms, ePy)
				Utility.Deserialize(Of Short)(ms, iAnsSnr)

				Utility.Deserialize(ms, iKorrSeite)
				Utility.Deserialize(ms, iVerbPtr)
				Utility.Deserialize(ms, iLageSeiteInEcke)
				Utility.Deserialize(ms, bOfwGr180)
				Utility.Deserialize(ms, bDurch)
				Utility.Deserialize(ms, bSonder)
				Utility.Deserialize(ms, sVerbArt)
				Utility.Deserialize(ms, iVerbTyp)
			Finally
				ms.Flush()
				ms.Close()
			End Try
		End Sub
		''' <summary>
		''' Starts from a default instance and copies the array contents into its own arrays, so the
		''' clone shares no array with the source. The scalars are value types and copy directly.
		''' </summary>
		Public Function Clone() As Pfostendaten Implements ISimpleCloneable(Of Pfostendaten).Clone
			Dim res As Pfostendaten = New Pfostendaten

			Array.Copy(ePx, res.ePx, ePx.Length)
			Array.Copy(ePy, res.ePy, ePy.Length)
			Array.Copy(iAnsSnr, res.iAnsSnr, iAnsSnr.Length)

			res.iKorrSeite = iKorrSeite
			res.iVerbPtr = iVerbPtr
			res.iLageSeiteInEcke = iLageSeiteInEcke
			res.bOfwGr180 = bOfwGr180
			res.bDurch = bDurch
			res.bSonder = bSonder
			res.sVerbArt = sVerbArt
			res.iVerbTyp = iVerbTyp

			Return res
		End Function
		''' <summary>
		''' Adds up the serialized size of every field in the order Serialize writes them. Serialize
		''' passes this total to the ArchiveStream constructor.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Dim size As Integer
			size = 0
			size += Utility.SizeOf(Of Single)(ePx)
			size += Utility.SizeOf(Of Single)(ePy)
			size += Utility.SizeOf(Of Short)(iAnsSnr)

			size += Utility.SizeOf(Of Short)(iKorrSeite)
			size += Utility.SizeOf(Of Short)(iVerbPtr)
			size += Utility.SizeOf(Of Short)(iLageSeiteInEcke)
			size += Utility.SizeOf(Of Boolean)(bOfwGr180)
			size += Utility.SizeOf(Of Boolean)(bDurch)
			size += Utility.SizeOf(Of Boolean)(bSonder)
			size += Utility.SizeOf(Of Char)(sVerbArt)
			size += Utility.SizeOf(Of Byte)(iVerbTyp)
			Return size
		End Function
		''' <summary>
		''' Writes each field's bytes in the order Deserialize reads them. The bytes are captured
		''' with ToArray inside Try, before Finally closes the stream; if a write throws, the
		''' exception propagates after cleanup and the Return is not reached.
		''' </summary>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim ms As New ArchiveStream(SizeOf)
			Dim rawData As Byte() = Nothing

			Try
				ms.WriteBytes(Utility.Serialize(Of Single)(ePx))
				ms.WriteBytes(Utility.Serialize(Of Single)(ePy))
				ms.WriteBytes(Utility.Serialize(Of Short)(iAnsSnr))

				ms.WriteBytes(Utility.Serialize(Of Short)(iKorrSeite))
				ms.WriteBytes(Utility.Serialize(Of Short)(iVerbPtr))
				ms.WriteBytes(Utility.Serialize(Of Short)(iLageSeiteInEcke))
				ms.WriteBytes(Utility.Serialize(bOfwGr180))
				ms.WriteBytes(Utility.Serialize(bDurch))
				ms.WriteBytes(Utility.Serialize(bSonder))
				ms.WriteBytes(Utility.Serialize(Of Char)(sVerbArt))
				ms.WriteBytes(Utility.Serialize(Of Byte)(iVerbTyp))

				rawData = ms.ToArray
			Finally
				ms.Flush()
				ms.Close()
			End Try

			Return rawData
		End Function

#End Region

	End Class

End Namespace
