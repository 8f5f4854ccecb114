Imports Telbetra.Framework.IO

Namespace Types

	''' <summary>
	''' Glass data record of three value fields. Every field is a value type, so Clone gives a fully
	''' independent copy.
	''' </summary>
	Public NotInheritable Class UNglasdaten

		Implements ITransformable
		Implements ISimpleCloneable(Of UNglasdaten)

		''' <summary>The version of this class. This is used for serialization purposes.</summary>
		Private Const s_Version As Integer = 1

		Private m_lLsgNr As Integer
		Private m_iGlasdicke As Short
		Private m_sBermodGlasleiste As Char

		#Region "Construction"

		Public Sub New()
			' no initializing needed here
		End Sub

		''' <summary>
		''' Overwrites the defaults with stored values. The array must hold data written by
		''' Serialize of this class.
		''' </summary>
		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		#End Region

		#Region "Properties"

		Public Property lLsgNr() As Integer
			Get
				Return m_lLsgNr
			End Get
			Set(ByVal Value As Integer)
				m_lLsgNr = Value
			End Set
		End Property

		Public Property iGlasdicke() As Short
			Get
				Return m_iGlasdicke
			End Get
			Set(ByVal Value As Short)
				m_iGlasdicke = Value
			End Set
		End Property

		Public Property sBermodGlasleiste() As Char
			Get
				Return m_sBermodGlasleiste
			End Get
			Set
				m_sBermodGlasleiste = Value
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
				' The field order here is the stored layout: lLsgNr, iGlasdicke,
				' sBermodGlasleiste. Serialize and SizeOf must keep the same order and set.
				Utility.Deserialize(archive, lLsgNr)
				Utility.Deserialize(archive, iGlasdicke)
				Utility.Deserialize(archive, sBermodGlasleiste)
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

		Public Function Clone() As UNglasdaten Implements ISimpleCloneable(Of UNglasdaten).Clone
			Return New UNglasdaten() With {
				.lLsgNr = lLsgNr,
				.iGlasdicke = iGlasdicke,
				.sBermodGlasleiste = sBermodGlasleiste
			}
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 +
				Utility.SizeOf(lLsgNr) +
				Utility.SizeOf(iGlasdicke) +
				Utility.SizeOf(sBermodGlasleiste)
		End Function

		''' <summary>
		''' Transforms this real world object into a byte array.
		''' </summary>
		''' <returns>The byte array, containing the transformed object, ready to be persistet on disc.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim archive As New ArchiveStream(SizeOf())
			' Stays Nothing only if a write throws, in which case the exception leaves the method
			' and nothing is returned.
			Dim transformation As Byte() = Nothing
			Try
				archive.WriteBytes(Utility.Serialize(lLsgNr))
				archive.WriteBytes(Utility.Serialize(iGlasdicke))
				archive.WriteBytes(Utility.Serialize(sBermodGlasleiste))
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
