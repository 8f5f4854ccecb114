' Holds a standard fill record: an input record, two Byte2 values, two Byte6 values, a fill add-on
' record, two raw bytes and a Byte5 value. It converts all of this to and from a byte array. The
' order tFuEin, iSzr, sSonder, tSprosse, sStrukSch, sSkizze2 is shared by Deserialize, SizeOf and
' Serialize and fixes the byte layout. Serialize sizes an ArchiveStream from SizeOf and appends
' each field's serialized bytes. Clone fills a new instance: nested records through Clone, the
' object arrays through Utility.Clone, and the byte pair through Array.Copy.
Imports System.Diagnostics.CodeAnalysis


Namespace Types
	Public NotInheritable Class UMUmStandard
		Implements ISimpleCloneable(Of UMUmStandard)
		Implements ITransformable


#Region " Private Members "

		Private Const s_Version As Integer = 1

		Private m_tFuEin As New UMfuellungsEingabe()
		''' <summary>
		''' Two elements each, indices 0 and 1. iSzr and sSonder hold objects; sStrukSch holds plain
		''' bytes.
		''' </summary>
		Private m_iSzr(0 To 2 - 1) As Byte2 'Integer
		Private m_sSonder(0 To 2 - 1) As Byte6 'Integer
		Private m_tSprosse As New UMfuellungsEingabeZusatz()
		Private m_sStrukSch(0 To 2 - 1) As Byte 'Char
		Private m_sSkizze2 As New Byte5()

#End Region 'Private Members


		' Allow default c'tor
		Public Sub New()
			' The object arrays are prepared by Utility.Initialize. The byte-array constructor
			' does not run this step before Deserialize.
			Utility.Initialize(Me.iSzr)
			Utility.Initialize(Me.sSonder)
			' sStrukSch holds Byte values, so it is filled with an explicit zero instead of
			' objects.
			Utility.Initialize(Me.sStrukSch, CType(0, Byte))
		End Sub


		''' <summary>
		''' Deserialize fills every field from the bytes in serialized order.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub


		Public Function Clone() As UMUmStandard Implements ISimpleCloneable(Of UMUmStandard).Clone
			Dim target As New UMUmStandard()

			target.tFuEin = Me.tFuEin.Clone()
			' Copies into the arrays that the target's default constructor has just prepared.
			Utility.Clone(Me.iSzr, target.iSzr)
			Utility.Clone(Me.sSonder, target.sSonder)
			target.tSprosse = Me.tSprosse.Clone()
			' Byte elements are values, so this copies the two bytes themselves and the copy
			' shares nothing with the source.
			Array.Copy(Me.sStrukSch, target.m_sStrukSch, Me.m_sStrukSch.Length)
			target.sSkizze2 = Me.sSkizze2.Clone()

			Return target
		End Function 'Clone


		Public Property tFuEin() As UMfuellungsEingabe
			Get
				Return Me.m_tFuEin
			End Get

			Set(ByVal value As UMfuellungsEingabe)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_tFuEin = value
			End Set
		End Property 'tFuEin


		<SuppressMessage("Microsoft.Design", "CA1814:PreferJaggedArraysOverMultidimensional")> _
		<SuppressMessage("Microsoft.Design", "CA1813:AvoidUnsealedAttributes")> _
		<SuppressMessage("Microsoft.Security", "CA2105:ArrayFieldsShouldNotBeReadOnly")> _
		Public Property iSzr() As Byte2()
			Get
				Return Me.m_iSzr
			End Get

			Set(ByVal value As Byte2())
				' Nothing throws ArgumentNullException, and a length other than two throws
				' ArgumentOutOfRangeException.
				If value Is Nothing Then Throw New ArgumentNullException("value")
				If Me.m_iSzr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
				' Element references are copied into the existing array, so the array object stays
				' the same while its elements are shared with the caller's.
				System.Array.Copy(value, Me.m_iSzr, value.Length)
			End Set
		End Property 'iSzr


		<SuppressMessage("Microsoft.Design", "CA1814:PreferJaggedArraysOverMultidimensional")> _
		<SuppressMessage("Microsoft.Design", "CA1813:AvoidUnsealedAttributes")> _
		<SuppressMessage("Microsoft.Security", "CA2105:ArrayFieldsShouldNotBeReadOnly")> _
		Public Property sSonder() As Byte6()
			Get
				Return Me.m_sSonder
			End Get

			Set(ByVal value As Byte6())
				' Same rules as iSzr: the argument must not be Nothing and must have exactly two
				' elements.
				If value Is Nothing Then Throw New ArgumentNullException("value")
				If Me.m_sSonder.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
				System.Array.Copy(value, Me.m_sSonder, value.Length)
			End Set
		End Property 'sSonder


		Public Property tSprosse() As UMfuellungsEingabeZusatz
			Get
				Return Me.m_tSprosse
			End Get

			Set(ByVal value As UMfuellungsEingabeZusatz)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_tSprosse = value
			End Set
		End Property 'tSprosse


		Public Property sStrukSch() As Byte()
			Get
				Return Me.m_sStrukSch
			End Get

			Set(ByVal value As Byte())
				' Here only Array.Copy checks the input. Nothing makes it throw
				' ArgumentNullException, and more than two bytes make it throw ArgumentException.
				' A one-byte array overwrites only index 0.
				Array.Copy(value, Me.m_sStrukSch, value.Length)
			End Set
		End Property 'sStrukSch


		Public Property sSkizze2() As Byte5
			Get
				Return Me.m_sSkizze2
			End Get

			Set(ByVal value As Byte5)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_sSkizze2 = value
			End Set
		End Property 'sSkizze2


		#Region " Deserialization / Serialization "

			Public ReadOnly Property Version() As Integer Implements ITransformable.Version
				Get
					Return s_Version
				End Get
			End Property


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(transformation)

				' Reads mirror the write order in Serialize one for one.
				Try
					Utility.Deserialize(archive, Me.tFuEin)
					Utility.Deserialize(archive, Me.iSzr)
					Utility.Deserialize(archive, Me.sSonder)
					Utility.Deserialize(archive, Me.tSprosse)
					Utility.Deserialize(archive, Me.sStrukSch)

					Utility.Deserialize(archive, Me.sSkizze2)
				Finally
					archive.Flush()
					archive.Close()
				End Try
			End Sub


			''' <summary>
			''' Adds up every field, both elements of each array included, and Serialize uses the
			''' total as the archive's starting size.
			''' </summary>
			Public Function SizeOf() As Integer Implements ITransformable.SizeOf
				Dim s As Integer = 0

				s += Utility.SizeOf(Me.tFuEin)
				s += Utility.SizeOf(Me.iSzr)
				s += Utility.SizeOf(Me.sSonder)
				s += Utility.SizeOf(Me.tSprosse)
				s += Utility.SizeOf(Me.sStrukSch)
				s += Utility.SizeOf(Me.sSkizze2)

				Return s
			End Function


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Function Serialize() As Byte() Implements ITransformable.Serialize
				' Created at the size SizeOf computes from the current values.
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
				Dim transformation As Byte() = Nothing

				Try
					' Appended in the same order that Deserialize reads.
					archive.WriteBytes(Utility.Serialize(Me.tFuEin))
					archive.WriteBytes(Utility.Serialize(Me.iSzr))
					archive.WriteBytes(Utility.Serialize(Me.sSonder))
					archive.WriteBytes(Utility.Serialize(Me.tSprosse))
					archive.WriteBytes(Utility.Serialize(Me.sStrukSch))

					archive.WriteBytes(Utility.Serialize(Me.sSkizze2))

					' Copied out before the Finally closes the archive. If a write throws, the
					' exception propagates instead of a value being returned.
					transformation = archive.ToArray()
				Finally
					archive.Flush()
					archive.Close()
				End Try

				Return transformation
			End Function

		#End Region 'Deserialization / Serialization

	End Class 'UMUmStandard

End Namespace 'Telbetra.Construction.Types
