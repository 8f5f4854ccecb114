Imports Telbetra.Framework.IO

Namespace Types

	''' <summary>
	''' Entry of a dimension chain with eleven fields, all value types, so Clone yields an
	''' independent copy.
	''' </summary>
	Public NotInheritable Class UNmasskette

		Implements ITransformable
		Implements ISimpleCloneable(Of UNmasskette)

		''' <summary>The version of this class. This is used for serialization purposes.</summary>
		Private Const s_Version As Integer = 1

		Private m_sKenn As Char
		Private m_sLage As Char
		Private m_iIdx As Short
		Private m_eXY As Single
		Private m_eAnfYX As Single
		Private m_eEndYX As Single
		Private m_iAnzFalz As Short
		Private m_iPtrFalz As Short
		Private m_eFalzLO As Single
		Private m_eFalzRU As Single
		Private m_eEkoppl As Single

		#Region "Construction"

		Public Sub New()
			' no initializing needed here
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		#End Region

		#Region "Properties"

		''' <summary>
		''' Kennzeichen der Massachse: Q = Querachse, L = Laengsachse.
		''' </summary>
		''' <remarks>
		''' Die Querachse verlaeuft immer in der Ebene der Zarge.
		''' </remarks>
		Public Property sKenn() As Char
			Get
				Return m_sKenn
			End Get
			Set(ByVal Value As Char)
				m_sKenn = Value
			End Set
		End Property

		''' <summary>
		''' Lage der Masskette: O = unter der Oberzarge,
		''' U = unter der Unterzarge, M = unter der Mitte,
		''' S = links, D = rechts. Bei sKenn='Q' immer ein 'M'.
		''' Die Masskette liegt nicht in der Standardlage, wenn sie eine
		''' Verschiebung aufweist (EK-Kette).
		''' </summary>
		Public Property sLage() As Char
			Get
				Return m_sLage
			End Get
			Set(ByVal Value As Char)
				' This setter does not enforce the rule tying sLage to sKenn, that a 'Q' axis
				' always has 'M'.
				m_sLage = Value
			End Set
		End Property

		''' <summary>
		''' Aktueller Index in Positionskette/Flaechenkette
		''' </summary>
		Public Property iIdx() As Short
			Get
				Return m_iIdx
			End Get
			Set(ByVal Value As Short)
				m_iIdx = Value
			End Set
		End Property

		Public Property eXY() As Single
			Get
				Return m_eXY
			End Get
			Set(ByVal Value As Single)
				m_eXY = Value
			End Set
		End Property

		Public Property eAnfYX() As Single
			Get
				Return m_eAnfYX
			End Get
			Set(ByVal Value As Single)
				m_eAnfYX = Value
			End Set
		End Property

		Public Property eEndYX() As Single
			Get
				Return m_eEndYX
			End Get
			Set(ByVal Value As Single)
				m_eEndYX = Value
			End Set
		End Property

		''' <summary>
		''' Gesamte Anzahl der Falze bis zum Ende dieser Masskette
		''' </summary>
		''' <remarks>
		''' Zaehler ist 0-basiert.
		''' </remarks>
		Public Property iAnzFalz() As Short
			Get
				Return m_iAnzFalz
			End Get
			Set(ByVal Value As Short)
				m_iAnzFalz = Value
			End Set
		End Property

		''' <summary>
		''' Zeiger auf die Falzmassketten der Zarge ab diesem Eintrag
		''' </summary>
		Public Property iPtrFalz() As Short
			Get
				Return m_iPtrFalz
			End Get
			Set(ByVal Value As Short)
				' Not checked against any range here.
				m_iPtrFalz = Value
			End Set
		End Property

		Public Property eFalzLO() As Single
			Get
				Return m_eFalzLO
			End Get
			Set(ByVal Value As Single)
				m_eFalzLO = Value
			End Set
		End Property

		Public Property eFalzRU() As Single
			Get
				Return m_eFalzRU
			End Get
			Set(ByVal Value As Single)
				m_eFalzRU = Value
			End Set
		End Property

		Public Property eEkoppl() As Single
			Get
				Return m_eEkoppl
			End Get
			Set(ByVal Value As Single)
				m_eEkoppl = Value
			End Set
		End Property

		#End Region

		#Region "ITransformable Implementation"

		''' <summary>
		''' Reconstruct the realworld object from the given binary stream.
		''' </summary>
		''' <param name="transformation">The binary data, representing a serialized version of this instance.</param>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim archive As New ArchiveStream(transformation)
			Try
				' Eleven reads in the fixed stored order: sKenn and sLage first, then iIdx and the
				' Single values. Any change must be made identically in Serialize and SizeOf, or
				' stored chains are read back with shifted values. Most of these fields are
				' Single, so a swap between them fails silently.
				Utility.Deserialize(archive, sKenn)
				Utility.Deserialize(archive, sLage)
				Utility.Deserialize(archive, iIdx)
				Utility.Deserialize(archive, eXY)
				Utility.Deserialize(archive, eAnfYX)
				Utility.Deserialize(archive, eEndYX)
				Utility.Deserialize(archive, iAnzFalz)
				Utility.Deserialize(archive, iPtrFalz)
				Utility.Deserialize(archive, eFalzLO)
				Utility.Deserialize(archive, eFalzRU)
				Utility.Deserialize(archive, eEkoppl)
			Finally
				' Closes the stream even when a read throws. Fields read before the failure keep
				' their new values.
				archive.Flush()
				archive.Close()
			End Try
		End Sub

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		#End Region

		#Region "ISimpleCloneable Implementation"

		Public Function Clone() As UNmasskette Implements ISimpleCloneable(Of UNmasskette).Clone
			' Copies every field. A field added to the class but not listed here stays at its
			' default in clones.
			Return New UNmasskette() With {
				.sKenn = sKenn,
				.sLage = sLage,
				.iIdx = iIdx,
				.eXY = eXY,
				.eAnfYX = eAnfYX,
				.eEndYX = eEndYX,
				.iAnzFalz = iAnzFalz,
				.iPtrFalz = iPtrFalz,
				.eFalzLO = eFalzLO,
				.eFalzRU = eFalzRU,
				.eEkoppl = eEkoppl
			}
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Same eleven fields as Serialize. The total sets the initial capacity of the archive.
			Return 0 +
				Utility.SizeOf(sKenn) +
				Utility.SizeOf(sLage) +
				Utility.SizeOf(iIdx) +
				Utility.SizeOf(eXY) +
				Utility.SizeOf(eAnfYX) +
				Utility.SizeOf(eEndYX) +
				Utility.SizeOf(iAnzFalz) +
				Utility.SizeOf(iPtrFalz) +
				Utility.SizeOf(eFalzLO) +
				Utility.SizeOf(eFalzRU) +
				Utility.SizeOf(eEkoppl)
		End Function

		''' <summary>
		''' Transforms this real world object into a byte array.
		''' </summary>
		''' <returns>The byte array, containing the transformed object, ready to be persistet on disc.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim archive As New ArchiveStream(SizeOf())
			Dim transformation As Byte() = Nothing
			Try
				' The order must equal Deserialize.
				archive.WriteBytes(Utility.Serialize(sKenn))
				archive.WriteBytes(Utility.Serialize(sLage))
				archive.WriteBytes(Utility.Serialize(iIdx))
				archive.WriteBytes(Utility.Serialize(eXY))
				archive.WriteBytes(Utility.Serialize(eAnfYX))
				archive.WriteBytes(Utility.Serialize(eEndYX))
				archive.WriteBytes(Utility.Serialize(iAnzFalz))
				archive.WriteBytes(Utility.Serialize(iPtrFalz))
				archive.WriteBytes(Utility.Serialize(eFalzLO))
				archive.WriteBytes(Utility.Serialize(eFalzRU))
				archive.WriteBytes(Utility.Serialize(eEkoppl))
				transformation = archive.ToArray()
			Finally
				archive.Flush()
				archive.Close()
			End Try
			Return transformation
		End Function

		#End Region

	End Class

End Namespace
