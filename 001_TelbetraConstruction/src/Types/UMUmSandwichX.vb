' Holds a UMfuellungsEingabeX input record, two Byte2 values and a ten-row UMsandwichzeileX table,
' and moves them to and from a byte array. The order tFuEin, iGesDicke, iAnzTab, tTabelle is the
' same in Deserialize, SizeOf and Serialize, and that order is the byte layout. Serialize sizes an
' ArchiveStream with SizeOf and appends each field's bytes. Clone copies each nested object and
' table row into a fresh instance, so the copy does not share these objects with the source.
Imports System.Diagnostics.CodeAnalysis


Namespace Types
	Public NotInheritable Class UMUmSandwichX
		Implements ISimpleCloneable(Of UMUmSandwichX)
		Implements ITransformable


#Region " Private Members "

		Private Const s_Version As Integer = 1

		Private m_tFuEin As New UMfuellungsEingabeX()
		Private m_iGesDicke As New Byte2() ' Integer
		Private m_iAnzTab As New Byte2() ' Integer
		''' <summary>
		''' Ten rows at indices 0 to 9. The setter only accepts arrays of this length.
		''' </summary>
		Private m_tTabelle(0 To 10 - 1) As UMsandwichzeileX

#End Region 'Private Members


		' Allow default c'tor
		Public Sub New()
			' Utility.Initialize prepares the table here. The byte-array constructor skips this
			' step and calls Deserialize directly.
			Utility.Initialize(Me.tTabelle)
		End Sub


		''' <summary>
		''' All four fields are filled by Deserialize from the given bytes.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub


		Public Function Clone() As UMUmSandwichX Implements ISimpleCloneable(Of UMUmSandwichX).Clone
			' The default constructor has already set up target.tTabelle, so Utility.Clone can
			' copy rows into it.
			Dim target As New UMUmSandwichX()

			target.tFuEin = Me.tFuEin.Clone()
			target.iGesDicke = Me.iGesDicke.Clone()
			target.iAnzTab = Me.iAnzTab.Clone()
			Utility.Clone(Me.tTabelle, target.tTabelle)

			Return target
		End Function 'Clone


		Public Property tFuEin() As UMfuellungsEingabeX
			Get
				Return Me.m_tFuEin
			End Get

			Set(ByVal value As UMfuellungsEingabeX)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_tFuEin = value
			End Set
		End Property 'tFuEin


		Public Property iGesDicke() As Byte2
			Get
				Return Me.m_iGesDicke
			End Get

			Set(ByVal value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_iGesDicke = value
			End Set
		End Property 'iGesDicke


		Public Property iAnzTab() As Byte2
			Get
				Return Me.m_iAnzTab
			End Get

			Set(ByVal value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_iAnzTab = value
			End Set
		End Property 'iAnzTab


		<SuppressMessage("Microsoft.Design", "CA1813:AvoidUnsealedAttributes")> _
		<SuppressMessage("Microsoft.Security", "CA2105:ArrayFieldsShouldNotBeReadOnly")> _
		Public Property tTabelle() As UMsandwichzeileX()
			Get
				Return Me.m_tTabelle
			End Get

			Set(ByVal value As UMsandwichzeileX())
				' A Nothing argument throws ArgumentNullException, and a length other than ten
				' throws ArgumentOutOfRangeException.
				If value Is Nothing Then Throw New ArgumentNullException("value")
				If Me.m_tTabelle.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
				' Overwrites the row references in place, so references already handed out by the
				' getter still point to this array.
				System.Array.Copy(value, Me.m_tTabelle, value.Length)
			End Set
		End Property 'tTabelle


		#Region " Deserialization / Serialization "

			Public ReadOnly Property Version() As Integer Implements ITransformable.Version
				Get
					Return s_Version
				End Get
			End Property


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(transformation)

				' The field sequence must match Serialize exactly, or every later value would be
				' read from the wrong bytes.
				Try
					Utility.Deserialize(archive, Me.tFuEin)
					Utility.Deserialize(archive, Me.iGesDicke)
					Utility.Deserialize(archive, Me.iAnzTab)
					Utility.Deserialize(archive, Me.tTabelle)
				Finally
					' Cleanup runs on every path, including when a read throws.
					archive.Flush()
					archive.Close()
				End Try
			End Sub


			Public Function SizeOf() As Integer Implements ITransformable.SizeOf
				Dim s As Integer = 0

				' Totals every field, including all ten table rows, to size the archive used by
				' Serialize.
				s += Utility.SizeOf(Me.tFuEin)
				s += Utility.SizeOf(Me.iGesDicke)
				s += Utility.SizeOf(Me.iAnzTab)
				s += Utility.SizeOf(Me.tTabelle)

				Return s
			End Function


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Function Serialize() As Byte() Implements ITransformable.Serialize
				' Allocated at the size SizeOf reports for the current values.
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
				Dim transformation As Byte() = Nothing

				Try
					archive.WriteBytes(Utility.Serialize(Me.tFuEin))
					archive.WriteBytes(Utility.Serialize(Me.iGesDicke))
					archive.WriteBytes(Utility.Serialize(Me.iAnzTab))
					' All ten rows are written whatever iAnzTab contains.
					archive.WriteBytes(Utility.Serialize(Me.tTabelle))

					' Taken from the archive before the Finally closes it.
					transformation = archive.ToArray()
				Finally
					archive.Flush()
					archive.Close()
				End Try

				Return transformation
			End Function

		#End Region 'Deserialization / Serialization

	End Class 'UMUmSandwichX

End Namespace 'Telbetra.Construction.Types
