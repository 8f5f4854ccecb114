Imports Telbetra.Framework.IO

Namespace Types

	''' <summary>
	''' Describes a turned page area, reference Page
	''' </summary>
	Public NotInheritable Class UrBereichSeite

		Implements ITransformable
		Implements ISimpleCloneable(Of UrBereichSeite)

		''' <summary>The version of this class. This is used for serialization purposes.</summary>
		Private Const s_Version As Integer = 1

		Private m_sLage As Char
		Private m_iNr As Short

		#Region "Construction"

		Public Sub New()
			' no initializing needed here
		End Sub

		''' <summary>
		''' Fills the instance from bytes produced by Serialize, reading sLage before iNr.
		''' </summary>
		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		#End Region

		#Region "Properties"

		''' <summary>
		''' Garage Position: U = Unten, O = Oben, R = rechte Laengsseite, L = linke Laengsseite
		''' </summary>
		Public Property sLage() As Char
			Get
				Return m_sLage
			End Get
			Set(ByVal Value As Char)
				' Any Char is accepted here; the letters listed above are not checked.
				m_sLage = Value
			End Set
		End Property

		''' <summary>
		''' Fachnummer
		''' </summary>
		Public Property iNr() As Short
			Get
				Return m_iNr
			End Get
			Set(ByVal Value As Short)
				m_iNr = Value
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
				' The order sLage then iNr is the stored layout and must match Serialize and
				' SizeOf.
				Utility.Deserialize(archive, sLage)
				Utility.Deserialize(archive, iNr)
			Finally
				' Closes the stream whether or not a read failed.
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

		Public Function Clone() As UrBereichSeite Implements ISimpleCloneable(Of UrBereichSeite).Clone
			' Both fields are value types, so the clone is independent.
			Return New UrBereichSeite() With {
				.sLage = sLage,
				.iNr = iNr
			}
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Same two fields as Serialize; the sum is the archive's initial capacity.
			Return 0 +
				Utility.SizeOf(sLage) +
				Utility.SizeOf(iNr)
		End Function

		''' <summary>
		''' Transforms this real world object into a byte array.
		''' </summary>
		''' <returns>The byte array, containing the transformed object, ready to be persistet on disc.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim archive As New ArchiveStream(SizeOf())
			Dim transformation As Byte() = Nothing
			Try
				archive.WriteBytes(Utility.Serialize(sLage))
				archive.WriteBytes(Utility.Serialize(iNr))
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
