' Keeps a fixed-layout record of single bytes, two Byte6 values and three Byte30 text slots, and
' moves it to and from a byte array. The field order sFehlerKz, sChByte, sKosten, sModus, sModell,
' sVerglOrt, sText is shared by Deserialize, SizeOf and Serialize, so the byte layout depends on
' all three staying in step. Serialize allocates an ArchiveStream with SizeOf and appends each
' field's serialized bytes. Clone builds a new instance and copies each object-valued field or
' array element, so the copy holds its own Byte6 objects and fills its own sText array.
Imports System.Diagnostics.CodeAnalysis


Namespace Types
	Public NotInheritable Class UMUMFertigFuellung
		Implements ISimpleCloneable(Of UMUMFertigFuellung)
		Implements ITransformable


#Region " Private Members "

		Private Const s_Version As Integer = 1

		Private m_sFehlerKz As Byte 'Char
		Private m_sChByte As Byte
		''' <summary>
		''' Reference fields start as new objects, and their setters refuse Nothing, so callers can
		''' use them without null checks.
		''' </summary>
		Private m_sKosten As New Byte6()
		Private m_sModus As Byte
		Private m_sModell As New Byte6()
		Private m_sVerglOrt As Byte
		''' <summary>
		''' Declared with bounds 0 To 2, so sText always has exactly three Byte30 elements, and the
		''' setter keeps that length.
		''' </summary>
		Private m_sText(0 To 3 - 1) As Byte30

#End Region 'Private Members


		' Allow default c'tor
		Public Sub New()
			' Only this constructor runs Utility.Initialize on sText; the byte-array constructor
			' goes straight to Deserialize.
			Utility.Initialize(Me.sText)
		End Sub


		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub


		''' <summary>
		''' Starting from a default-constructed target means target.sText already exists, so
		''' Utility.Clone can copy into it in place.
		''' </summary>
		Public Function Clone() As UMUMFertigFuellung Implements ISimpleCloneable(Of UMUMFertigFuellung).Clone
			Dim target As New UMUMFertigFuellung()

			target.sFehlerKz = Me.sFehlerKz
			target.sChByte = Me.sChByte
			target.sKosten = Me.sKosten.Clone()
			target.sModus = Me.sModus
			target.sModell = Me.sModell.Clone()
			target.sVerglOrt = Me.sVerglOrt
			Utility.Clone(Me.sText, target.sText)

			Return target
		End Function 'Clone


		Public Property sFehlerKz() As Byte
			Get
				Return Me.m_sFehlerKz
			End Get

			Set(ByVal value As Byte)
				Me.m_sFehlerKz = value
			End Set
		End Property 'sFehlerKz


		Public Property sChByte() As Byte
			Get
				Return Me.m_sChByte
			End Get

			Set(ByVal value As Byte)
				Me.m_sChByte = value
			End Set
		End Property 'sChByte


		Public Property sKosten() As Byte6
			Get
				Return Me.m_sKosten
			End Get

			Set(ByVal value As Byte6)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_sKosten = value
			End Set
		End Property 'sKosten


		Public Property sModus() As Byte
			Get
				Return Me.m_sModus
			End Get

			Set(ByVal value As Byte)
				Me.m_sModus = value
			End Set
		End Property 'sModus


		Public Property sModell() As Byte6
			Get
				Return Me.m_sModell
			End Get

			Set(ByVal value As Byte6)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_sModell = value
			End Set
		End Property 'sModell


		Public Property sVerglOrt() As Byte
			Get
				Return Me.m_sVerglOrt
			End Get

			Set(ByVal value As Byte)
				Me.m_sVerglOrt = value
			End Set
		End Property 'sVerglOrt


		<SuppressMessage( "Microsoft.Design", "CA1813:AvoidUnsealedAttributes" )> _
		<SuppressMessage( "Microsoft.Security", "CA2105:ArrayFieldsShouldNotBeReadOnly" )> _
		Public Property sText() As Byte30()
			Get
				Return Me.m_sText
			End Get

			Set(ByVal value As Byte30())
				' A Nothing argument throws ArgumentNullException, and any length other than three
				' throws ArgumentOutOfRangeException.
				If value Is Nothing Then Throw New ArgumentNullException("value")
				If Me.m_sText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
				' Copies element references into the existing array instead of replacing it. An
				' array reference obtained earlier from the getter stays valid, but its elements
				' are the same objects as the caller's.
				System.Array.Copy(value, Me.m_sText, value.Length)
			End Set
		End Property 'sText


		#Region " Deserialization / Serialization "

			Public ReadOnly Property Version() As Integer Implements ITransformable.Version
				Get
					Return s_Version
				End Get
			End Property


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(transformation)
				' The read order here must match the write order in Serialize, field for field.
				Try
					Utility.Deserialize(archive, Me.sFehlerKz)
					Utility.Deserialize(archive, Me.sChByte)
					Utility.Deserialize(archive, Me.sKosten)
					Utility.Deserialize(archive, Me.sModus)
					Utility.Deserialize(archive, Me.sModell)
					Utility.Deserialize(archive, Me.sVerglOrt)
					Utility.Deserialize(archive, Me.sText)
				Finally
					archive.Flush()
					archive.Close()
				End Try
			End Sub


			''' <summary>
			''' The sum covers every field that Serialize writes, including all three sText
			''' elements. Serialize uses this total as the archive's starting size.
			''' </summary>
			Public Function SizeOf() As Integer Implements ITransformable.SizeOf
				Dim s As Integer = 0

				s += Utility.SizeOf(Me.sFehlerKz)
				s += Utility.SizeOf(Me.sChByte)
				s += Utility.SizeOf(Me.sKosten)
				s += Utility.SizeOf(Me.sModus)
				s += Utility.SizeOf(Me.sModell)
				s += Utility.SizeOf(Me.sVerglOrt)
				s += Utility.SizeOf(Me.sText)

				Return s
			End Function


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Function Serialize() As Byte() Implements ITransformable.Serialize
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
				Dim transformation As Byte() = Nothing

				Try
					' Each field is serialized on its own and then appended, so the output is the
					' concatenation of the parts in declaration order.
					archive.WriteBytes(Utility.Serialize(Me.sFehlerKz))
					archive.WriteBytes(Utility.Serialize(Me.sChByte))
					archive.WriteBytes(Utility.Serialize(Me.sKosten))
					archive.WriteBytes(Utility.Serialize(Me.sModus))
					archive.WriteBytes(Utility.Serialize(Me.sModell))
					archive.WriteBytes(Utility.Serialize(Me.sVerglOrt))
					archive.WriteBytes(Utility.Serialize(Me.sText))

					' The result is read from the archive before the Finally closes it.
					transformation = archive.ToArray()
				Finally
					archive.Flush()
					archive.Close()
				End Try

				Return transformation
			End Function

		#End Region 'Deserialization / Serialization

	End Class 'UMUMFertigFuellung

End Namespace 'Telbetra.Construction.Types
