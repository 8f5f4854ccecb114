Imports Telbetra.Framework.IO

Namespace Types

	''' <summary>
	''' Rebate entry of a dimension chain: a Short iLage and three Single values. All are value
	''' types, so Clone gives an independent copy.
	''' </summary>
	Public NotInheritable Class UNmassketteFalz

		Implements ITransformable
		Implements ISimpleCloneable(Of UNmassketteFalz)

		''' <summary>The version of this class. This is used for serialization purposes.</summary>
		Private Const s_Version As Integer = 1

		Private m_iLage As Short
		Private m_eAnfXY As Single
		Private m_eEndXY As Single
		Private m_eFalz As Single

		#Region "Construction"

		Public Sub New()
			' no initializing needed here
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		#End Region

		#Region "Properties"

		Public Property iLage() As Short
			Get
				Return m_iLage
			End Get
			Set(ByVal Value As Short)
				m_iLage = Value
			End Set
		End Property

		Public Property eAnfXY() As Single
			Get
				Return m_eAnfXY
			End Get
			Set(ByVal Value As Single)
				m_eAnfXY = Value
			End Set
		End Property

		Public Property eEndXY() As Single
			Get
				Return m_eEndXY
			End Get
			Set(ByVal Value As Single)
				m_eEndXY = Value
			End Set
		End Property

		Public Property eFalz() As Single
			Get
				Return m_eFalz
			End Get
			Set(ByVal Value As Single)
				m_eFalz = Value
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
				' Stored order is iLage, eAnfXY, eEndXY, eFalz. The three Single values share a
				' type, so a swapped line would not fail but would silently exchange the start,
				' end and rebate values.
				Utility.Deserialize(archive, iLage)
				Utility.Deserialize(archive, eAnfXY)
				Utility.Deserialize(archive, eEndXY)
				Utility.Deserialize(archive, eFalz)
			Finally
				' Closes the stream even when a read throws.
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

		Public Function Clone() As UNmassketteFalz Implements ISimpleCloneable(Of UNmassketteFalz).Clone
			Return New UNmassketteFalz() With {
				.iLage = iLage,
				.eAnfXY = eAnfXY,
				.eEndXY = eEndXY,
				.eFalz = eFalz
			}
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Must add up the same four fields that Serialize writes, because the total sizes the
			' archive.
			Return 0 +
				Utility.SizeOf(iLage) +
				Utility.SizeOf(eAnfXY) +
				Utility.SizeOf(eEndXY) +
				Utility.SizeOf(eFalz)
		End Function

		''' <summary>
		''' Transforms this real world object into a byte array.
		''' </summary>
		''' <returns>The byte array, containing the transformed object, ready to be persistet on disc.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim archive As New ArchiveStream(SizeOf())
			Dim transformation As Byte() = Nothing
			Try
				' Keep these writes in the order Deserialize reads them.
				archive.WriteBytes(Utility.Serialize(iLage))
				archive.WriteBytes(Utility.Serialize(eAnfXY))
				archive.WriteBytes(Utility.Serialize(eEndXY))
				archive.WriteBytes(Utility.Serialize(eFalz))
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
