Imports Telbetra.Framework.IO

Namespace Types

	''' <summary>
	''' Holds two Integer values, lLspNrLO and lLspNrRU. Both are value types, so Clone copies
	''' fully.
	''' </summary>
	Public NotInheritable Class UNstulpdaten

		Implements ITransformable
		Implements ISimpleCloneable(Of UNstulpdaten)

		''' <summary>The version of this class. This is used for serialization purposes.</summary>
		Private Const s_Version As Integer = 1

		Private m_lLspNrLO As Integer
		Private m_lLspNrRU As Integer

		#Region "Construction"

		Public Sub New()
			' no initializing needed here
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		#End Region

		#Region "Properties"

		Public Property lLspNrLO() As Integer
			Get
				Return m_lLspNrLO
			End Get
			Set(ByVal Value As Integer)
				m_lLspNrLO = Value
			End Set
		End Property

		Public Property lLspNrRU() As Integer
			Get
				Return m_lLspNrRU
			End Get
			Set(ByVal Value As Integer)
				m_lLspNrRU = Value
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
				' LO is stored before RU. Both have the same type, so swapping these two lines
				' would swap the sides in every stored record without raising any error.
				Utility.Deserialize(archive, lLspNrLO)
				Utility.Deserialize(archive, lLspNrRU)
			Finally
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

		Public Function Clone() As UNstulpdaten Implements ISimpleCloneable(Of UNstulpdaten).Clone
			Return New UNstulpdaten() With {
				.lLspNrLO = lLspNrLO,
				.lLspNrRU = lLspNrRU
			}
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Same two fields as Serialize; the sum gives the archive's initial capacity.
			Return 0 +
				Utility.SizeOf(lLspNrLO) +
				Utility.SizeOf(lLspNrRU)
		End Function

		''' <summary>
		''' Transforms this real world object into a byte array.
		''' </summary>
		''' <returns>The byte array, containing the transformed object, ready to be persistet on disc.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim archive As New ArchiveStream(SizeOf())
			Dim transformation As Byte() = Nothing
			Try
				' The order must stay LO then RU, matching Deserialize.
				archive.WriteBytes(Utility.Serialize(lLspNrLO))
				archive.WriteBytes(Utility.Serialize(lLspNrRU))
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
