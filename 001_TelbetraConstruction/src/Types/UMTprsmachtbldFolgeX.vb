' Stores an iPnr (Byte2) and an sLage byte and converts them to and from a byte array. Serialize
' writes the fields in the order iPnr, sLage into an ArchiveStream sized by SizeOf. Deserialize
' reads them back in that same order, and the byte-array constructor relies on Deserialize to do
' this. Reordering or adding a field means changing Deserialize, SizeOf and Serialize together.
' Clone gives the copy its own Byte2 rather than sharing the source's.
Imports System.Diagnostics.CodeAnalysis


Namespace Types
	Public NotInheritable Class UMTprsmachtbldFolgeX
		Implements ISimpleCloneable(Of UMTprsmachtbldFolgeX)
		Implements ITransformable


#Region " Private Members "

		Private Const s_Version As Integer = 1

		''' <summary>
		''' Created eagerly so the getter never returns Nothing, and the setter throws
		''' ArgumentNullException before replacing it.
		''' </summary>
		Private m_iPnr As New Byte2()
		Private m_sLage As Byte 'Char

#End Region 'Private Members


		' Allow default c'tor
		Public Sub New()
		End Sub


		''' <summary>
		''' Builds an instance straight from serialized bytes by handing them to Deserialize.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub


		Public Function Clone() As UMTprsmachtbldFolgeX Implements ISimpleCloneable(Of UMTprsmachtbldFolgeX).Clone
			' The object initializer goes through the property setters, so a Nothing from
			' iPnr.Clone would raise ArgumentNullException here.
			Return New UMTprsmachtbldFolgeX With { _
			 .iPnr = Me.iPnr.Clone(), _
			 .sLage = Me.sLage _
			}
		End Function 'Clone


		Public Property iPnr() As Byte2
			Get
				Return Me.m_iPnr
			End Get

			Set(ByVal value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_iPnr = value
			End Set
		End Property 'iPnr


		Public Property sLage() As Byte
			Get
				Return Me.m_sLage
			End Get

			Set(ByVal value As Byte)
				Me.m_sLage = value
			End Set
		End Property 'sLage


		#Region " Deserialization / Serialization "

			Public ReadOnly Property Version() As Integer Implements ITransformable.Version
				Get
					Return s_Version
				End Get
			End Property


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
				' The archive reads sequentially, so the field read first is the one Serialize
				' wrote first.
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(transformation)

				Try
					Utility.Deserialize(archive, Me.iPnr)
					Utility.Deserialize(archive, Me.sLage)
				Finally
					' Flush and Close run whether or not the reads succeed.
					archive.Flush()
					archive.Close()
				End Try
			End Sub


			Public Function SizeOf() As Integer Implements ITransformable.SizeOf
				Dim s As Integer = 0

				s += Utility.SizeOf(Me.iPnr)
				s += Utility.SizeOf(Me.sLage)

				Return s
			End Function


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Function Serialize() As Byte() Implements ITransformable.Serialize
				' The archive starts at the size that SizeOf reports for the current field values.
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
				Dim transformation As Byte() = Nothing

				Try
					archive.WriteBytes(Utility.Serialize(Me.iPnr))
					archive.WriteBytes(Utility.Serialize(Me.sLage))

					' The array is captured before the Finally closes the archive. If a write
					' throws, the exception propagates and nothing is returned.
					transformation = archive.ToArray()
				Finally
					archive.Flush()
					archive.Close()
				End Try

				Return transformation
			End Function

		#End Region 'Deserialization / Serialization

	End Class 'UMTprsmachtbldFolgeX

End Namespace 'Telbetra.Construction.Types
