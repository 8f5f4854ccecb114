' Holds one UMskizzensatz record and turns it into a byte array and back through ArchiveStream.
' The record has seven single fields plus a fixed table of 4126 Byte2 values. Serialize asks
' SizeOf for the buffer length and writes every field in declaration order. Deserialize, also
' reached from the byte-array constructor, reads the fields back in that same order, so all three
' methods must list them identically. Every setter refuses Nothing, which keeps each field
' non-null for Clone, SizeOf and Serialize.
Imports Telbetra.Framework.IO


Namespace Types
	Public NotInheritable Class UMskizzensatz
		Implements ISimpleCloneable(Of UMskizzensatz)
		Implements ITransformable
		' data
		Private m_sKey As Byte14 = New Byte14()
		Private m_sBez As Byte25 = New Byte25()
		Private m_sBearb As Byte20 = New Byte20()
		Private m_sDatum As Byte10 = New Byte10()
		Private m_iXmax As Byte2 = New Byte2()
		Private m_iYmax As Byte2 = New Byte2()
		Private m_iMa As Byte2 = New Byte2()
		''' <summary>
		''' Declared with 4126 slots (upper bound 4125). The iWerte setter keeps this length fixed,
		''' and the default constructor passes the array to Utility.Initialize.
		''' </summary>
		Private m_iWerte(4126 - 1) As Byte2
		' constants
		Private Const s_Version As Int32 = &H1
		Public Sub New()
			Utility.Initialize(iWerte)
		End Sub
		''' <summary>
		''' Builds the record from bytes made by Serialize. Utility.Initialize does not run on this
		''' path, so the table's contents come only from Deserialize.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			' forward to special method (necessary for deserialization constructors in derived classes)
			Me.Deserialize(transformation)
		End Sub
		' properties
		Public Property sKey As Byte14
			Get
				Return m_sKey
			End Get
			Set(ByVal value As Byte14)
				If (value Is Nothing) Then
					Throw New ArgumentNullException("value")
				End If
				m_sKey = value
			End Set
		End Property
		Public Property sBez As Byte25
			Get
				Return m_sBez
			End Get
			Set(ByVal value As Byte25)
				If (value Is Nothing) Then
					Throw New ArgumentNullException("value")
				End If
				m_sBez = value
			End Set
		End Property
		Public Property sBearb As Byte20
			Get
				Return m_sBearb
			End Get
			Set(ByVal value As Byte20)
				If (value Is Nothing) Then
					Throw New ArgumentNullException("value")
				End If
				m_sBearb = value
			End Set
		End Property
		Public Property sDatum As Byte10
			Get
				Return m_sDatum
			End Get
			Set(ByVal value As Byte10)
				If (value Is Nothing) Then
					Throw New ArgumentNullException("value")
				End If
				m_sDatum = value
			End Set
		End Property
		Public Property iXmax As Byte2
			Get
				Return m_iXmax
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then
					Throw New ArgumentNullException("value")
				End If
				m_iXmax = value
			End Set
		End Property
		Public Property iYmax As Byte2
			Get
				Return m_iYmax
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then
					Throw New ArgumentNullException("value")
				End If
				m_iYmax = value
			End Set
		End Property
		Public Property iMa As Byte2
			Get
				Return m_iMa
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then
					Throw New ArgumentNullException("value")
				End If
				m_iMa = value
			End Set
		End Property
		''' <summary>
		''' The getter returns the internal array itself, so callers can change its elements in
		''' place.
		''' </summary>
		Public Property iWerte As Byte2()
			Get
				Return m_iWerte
			End Get
			Set(ByVal value As Byte2())
				If (value Is Nothing) Then
					Throw New ArgumentNullException("value")
				End If
				' The setter copies elements into the existing array instead of keeping the
				' caller's array. A length other than 4126, for example 4125, throws
				' ArgumentOutOfRangeException and leaves the table untouched.
				If (m_iWerte.Length <> value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_iWerte, value.Length)
			End Set
		End Property
		Public ReadOnly Property Version As Int32 Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As ArchiveStream = New ArchiveStream(transformation)
			Try
				' This order must match Serialize and SizeOf; swapping two fields would shift the
				' bytes of every later field.
				Utility.Deserialize(stream, sKey)
				Utility.Deserialize(stream, sBez)
				Utility.Deserialize(stream, sBearb)
				Utility.Deserialize(stream, sDatum)
				Utility.Deserialize(stream, iXmax)
				Utility.Deserialize(stream, iYmax)
				Utility.Deserialize(stream, iMa)
				Utility.Deserialize(stream, iWerte)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub
		' ISimpleCloneable<UMskizzensatz> methods
		Public Function Clone() As UMskizzensatz Implements ISimpleCloneable(Of UMskizzensatz).Clone
			Dim newInstance As UMskizzensatz = New UMskizzensatz()
			' Each field is replaced with the result of its own Clone call. iWerte goes to
			' Utility.Clone together with the new instance's table, which the default constructor
			' already passed to Utility.Initialize.
			newInstance.sKey = sKey.Clone()
			newInstance.sBez = sBez.Clone()
			newInstance.sBearb = sBearb.Clone()
			newInstance.sDatum = sDatum.Clone()
			newInstance.iXmax = iXmax.Clone()
			newInstance.iYmax = iYmax.Clone()
			newInstance.iMa = iMa.Clone()
			Utility.Clone(iWerte, newInstance.iWerte)
			' job done
			Return newInstance
		End Function
		' object methods
		Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
			Dim size As Int32 = 0
			size += Utility.SizeOf(sKey)
			size += Utility.SizeOf(sBez)
			size += Utility.SizeOf(sBearb)
			size += Utility.SizeOf(sDatum)
			size += Utility.SizeOf(iXmax)
			size += Utility.SizeOf(iYmax)
			size += Utility.SizeOf(iMa)
			size += Utility.SizeOf(iWerte)
			Return size
		End Function
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is sized by SizeOf, so a new field must be added to SizeOf, Serialize and
			' Deserialize together.
			Dim stream As ArchiveStream = New ArchiveStream(SizeOf())
			Dim transformation As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(sKey))
				stream.WriteBytes(Utility.Serialize(sBez))
				stream.WriteBytes(Utility.Serialize(sBearb))
				stream.WriteBytes(Utility.Serialize(sDatum))
				stream.WriteBytes(Utility.Serialize(iXmax))
				stream.WriteBytes(Utility.Serialize(iYmax))
				stream.WriteBytes(Utility.Serialize(iMa))
				stream.WriteBytes(Utility.Serialize(iWerte))
				' The array is taken before Finally closes the stream. If a write throws, the
				' stream is still closed and the exception reaches the caller instead of a result.
				transformation = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return transformation
		End Function
	End Class
End Namespace
