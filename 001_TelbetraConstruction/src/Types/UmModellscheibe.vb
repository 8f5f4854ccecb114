' Holds the sKenn, iLfdNr and sKbez values, the three Byte4 values eGlas, eSandwich and eSprosse,
' and a 285-element sFrei array, and converts them to a byte array and back. Both constructors run
' Utility.Initialize on sFrei, and the byte constructor does so before it reads the fields.
' Serialize, Deserialize and SizeOf handle the seven fields in one order, with sFrei always last.
' Clone starts from a default instance and fills it with cloned values.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
	Public NotInheritable Class UmModellscheibe
		Implements ISimpleCloneable(Of UmModellscheibe), ITransformable

		Public Sub New()
			Utility.Initialize(sFrei)
		End Sub

		''' <summary>
		''' Runs New() first, so sFrei holds instances when the fields are read from bytes.
		''' </summary>
		Public Sub New(ByVal transformation() As Byte)
			Me.New()
			Deserialize(transformation)
		End Sub

		Private m_sKenn As New Byte1
		''' <summary>
		'''  Kennzeichen
		''' </summary>
		Public Property sKenn() As Byte1
			Get
				Return m_sKenn
			End Get
			Set(ByVal value As Byte1)
				' Unlike the other setters, this one has no null check, so Nothing is stored.
				m_sKenn = value
			End Set
		End Property

		Private m_iLfdNr As New Byte2
		''' <summary>
		'''  Laufende Nummer
		''' </summary>
		Public Property iLfdNr() As Byte2
			Get
				Return m_iLfdNr
			End Get
			Set(ByVal value As Byte2)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_iLfdNr = value
			End Set
		End Property

		Private m_sKbez As New Byte6
		''' <summary>
		'''  alter Kurzbezeichnung
		''' </summary>
		Public Property sKbez() As Byte6
			Get
				Return m_sKbez
			End Get
			Set(ByVal value As Byte6)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_sKbez = value
			End Set
		End Property

		Private m_eGlas As New Byte4
		''' <summary>
		'''  Glasdicke Einzelscheibe
		''' </summary>
		Public Property eGlas() As Byte4
			Get
				Return m_eGlas
			End Get
			Set(ByVal value As Byte4)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_eGlas = value
			End Set
		End Property

		Private m_eSandwich As New Byte4
		''' <summary>
		'''  Glasdicke Verbundglas
		''' </summary>
		Public Property eSandwich() As Byte4
			Get
				Return m_eSandwich
			End Get
			Set(ByVal value As Byte4)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_eSandwich = value
			End Set
		End Property

		Private m_eSprosse As New Byte4
		''' <summary>
		'''  Dicke von Sprosse/Setzholz
		''' </summary>
		Public Property eSprosse() As Byte4
			Get
				Return m_eSprosse
			End Get
			Set(ByVal value As Byte4)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_eSprosse = value
			End Set
		End Property

		''' <summary>
		''' An upper bound of 284 declares 285 slots, so the setter needs an array of exactly 285
		''' elements.
		''' </summary>
		Private m_sFrei(284) As Byte1
		''' <summary>
		'''  freie Parameter
		''' </summary>
		Public Property sFrei() As Byte1()
			Get
				Return m_sFrei
			End Get
			Set(ByVal value() As Byte1)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				If (m_sFrei.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				' The caller's element references are copied into the array this object owns, so
				' the array object itself stays the same.
				System.Array.Copy(value, m_sFrei, value.Length)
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
				' This order is the byte layout and matches Serialize exactly.
				Utility.Deserialize(iArchiveStream, sKenn)
				Utility.Deserialize(iArchiveStream, iLfdNr)
				Utility.Deserialize(iArchiveStream, sKbez)
				Utility.Deserialize(iArchiveStream, eGlas)
				Utility.Deserialize(iArchiveStream, eSandwich)
				Utility.Deserialize(iArchiveStream, eSprosse)
				' sFrei is read last, so its 285 elements form the tail of the data.
				Utility.Deserialize(iArchiveStream, sFrei)
			Finally
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
		End Sub

		Public Function Clone() As UmModellscheibe Implements ISimpleCloneable(Of UmModellscheibe).Clone
			' The default constructor gives the clone its own initialized sFrei before the values
			' are copied in.
			Dim iClone As UmModellscheibe = New UmModellscheibe()
			iClone.sKenn = Me.sKenn.Clone()
			iClone.iLfdNr = Me.iLfdNr.Clone()
			iClone.sKbez = Me.sKbez.Clone()
			iClone.eGlas = Me.eGlas.Clone()
			iClone.eSandwich = Me.eSandwich.Clone()
			iClone.eSprosse = Me.eSprosse.Clone()
			' Like the single fields, the sFrei elements are cloned one by one.
			Utility.Clone(Me.sFrei, iClone.sFrei)
			Return iClone
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' This is the sum of the seven field sizes, and sFrei contributes the size of all 285
			' of its elements.
			Return _
				 (0) _
				+Utility.SizeOf(sKenn) _
				+Utility.SizeOf(iLfdNr) _
				+Utility.SizeOf(sKbez) _
				+Utility.SizeOf(eGlas) _
				+Utility.SizeOf(eSandwich) _
				+Utility.SizeOf(eSprosse) _
				+Utility.SizeOf(sFrei)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is created at SizeOf's length before the seven fields are written into
			' it.
			Dim iArchiveStream As ArchiveStream = New ArchiveStream(SizeOf())
			Dim serialized() As Byte = Nothing
			Try
				iArchiveStream.WriteBytes(Utility.Serialize(sKenn))
				iArchiveStream.WriteBytes(Utility.Serialize(iLfdNr))
				iArchiveStream.WriteBytes(Utility.Serialize(sKbez))
				iArchiveStream.WriteBytes(Utility.Serialize(eGlas))
				iArchiveStream.WriteBytes(Utility.Serialize(eSandwich))
				iArchiveStream.WriteBytes(Utility.Serialize(eSprosse))
				iArchiveStream.WriteBytes(Utility.Serialize(sFrei))
				serialized = iArchiveStream.ToArray()
			Finally
				' Finally closes the stream after a good write and after a failed one.
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
			Return serialized
		End Function
	End Class
End Namespace
