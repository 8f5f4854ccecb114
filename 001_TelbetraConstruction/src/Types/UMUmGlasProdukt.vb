' Combines several nested records with scalar values and two arrays of Byte2 into one serializable
' product record. The order is tFuEin, tSprosse, tAufbau, tRandV, tTechW, bTechWerteOutOfDate,
' iMerkmale, sPermittedBy, sPermittedAt, dPsiSW, bRGBda, then iRGB. Deserialize, SizeOf and
' Serialize each walk this order, so they must change together. Serialize sizes an ArchiveStream
' with SizeOf, appends each field's serialized bytes and returns the array. Deserialize reads the
' fields back in that order. Clone calls Clone on each nested record and Byte value and copies the
' arrays element by element into the new instance's own arrays, so the copy shares none of these
' objects with the source.
Imports System.Diagnostics.CodeAnalysis


Namespace Types
	Public NotInheritable Class UMUmGlasProdukt
		Implements ISimpleCloneable(Of UMUmGlasProdukt)
		Implements ITransformable


#Region " Private Members "

		Private Const s_Version As Integer = 1

		''' <summary>
		''' Each nested record starts as a new instance, and its setter rejects Nothing, so these
		''' properties are never Nothing.
		''' </summary>
		Private m_tFuEin As New UMfuellungsEingabeGlasProdukt()
		Private m_tSprosse As New UMfuellungsEingabeZusatz()
		Private m_tAufbau As New UMGlasProduktAufbau()
		Private m_tRandV As New UMGlasProduktRandVerbund()
		Private m_tTechW As New UMGlasProduktTechnischeWerte()
		Private m_bTechWerteOutOfDate As New Byte2()
		Private m_iMerkmale As New Byte2() ' Integer
		Private m_sPermittedBy As New Byte20()
		Private m_sPermittedAt As New Byte19()
		Private m_dPsiSW As New Byte8() ' Double
		''' <summary>
		''' Four Byte2 elements, indices 0 to 3.
		''' </summary>
		Private m_bRGBda(0 To 4 - 1) As Byte2 'Boolean
		''' <summary>
		''' A 4 by 3 rectangular array with 12 Byte2 elements in total.
		''' </summary>
		Private m_iRGB(0 To 4 - 1, 0 To 3 - 1) As Byte2 'Integer

#End Region 'Private Members


		' Allow default c'tor
		Public Sub New()
			' Fills both arrays through Utility.Initialize. The byte-array constructor does not
			' call this and relies on Deserialize instead.
			Utility.Initialize(Me.bRGBda)
			Utility.Initialize(Me.iRGB)
		End Sub


		''' <summary>
		''' Hands the bytes straight to Deserialize, which fills all twelve fields in serialized
		''' order.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub


		Public Function Clone() As UMUmGlasProdukt Implements ISimpleCloneable(Of UMUmGlasProdukt).Clone
			' The new target already has its arrays from the default constructor, which lets
			' Utility.Clone below write into them.
			Dim target As New UMUmGlasProdukt()

			target.tFuEin = Me.tFuEin.Clone()
			target.tSprosse = Me.tSprosse.Clone()
			target.tAufbau = Me.tAufbau.Clone()
			target.tRandV = Me.tRandV.Clone()
			target.tTechW = Me.tTechW.Clone()
			target.bTechWerteOutOfDate = Me.bTechWerteOutOfDate.Clone()
			target.iMerkmale = Me.iMerkmale.Clone()
			target.sPermittedBy = Me.sPermittedBy.Clone()
			target.sPermittedAt = Me.sPermittedAt.Clone()
			target.dPsiSW = Me.dPsiSW.Clone()
			' Copies into target's existing arrays rather than assigning new ones, so the array
			' objects stay the ones the target created.
			Utility.Clone(Me.bRGBda, target.bRGBda)
			Utility.Clone(Me.iRGB, target.iRGB)

			Return target
		End Function 'Clone


		Public Property tFuEin() As UMfuellungsEingabeGlasProdukt
			Get
				Return Me.m_tFuEin
			End Get

			Set(ByVal value As UMfuellungsEingabeGlasProdukt)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_tFuEin = value
			End Set
		End Property 'tFuEin


		Public Property tSprosse() As UMfuellungsEingabeZusatz
			Get
				Return Me.m_tSprosse
			End Get

			Set(ByVal value As UMfuellungsEingabeZusatz)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_tSprosse = value
			End Set
		End Property 'tSprosse


		Public Property tAufbau() As UMGlasProduktAufbau
			Get
				Return Me.m_tAufbau
			End Get

			Set(ByVal value As UMGlasProduktAufbau)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_tAufbau = value
			End Set
		End Property 'tAufbau


		Public Property tRandV() As UMGlasProduktRandVerbund
			Get
				Return Me.m_tRandV
			End Get

			Set(ByVal value As UMGlasProduktRandVerbund)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_tRandV = value
			End Set
		End Property 'tRandV


		Public Property tTechW() As UMGlasProduktTechnischeWerte
			Get
				Return Me.m_tTechW
			End Get

			Set(ByVal value As UMGlasProduktTechnischeWerte)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_tTechW = value
			End Set
		End Property 'tTechW


		Public Property bTechWerteOutOfDate() As Byte2
			Get
				Return Me.m_bTechWerteOutOfDate
			End Get

			Set(ByVal value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_bTechWerteOutOfDate = value
			End Set
		End Property 'bTechWerteOutOfDate


		Public Property iMerkmale() As Byte2
			Get
				Return Me.m_iMerkmale
			End Get

			Set(ByVal value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_iMerkmale = value
			End Set
		End Property 'iMerkmale


		Public Property sPermittedBy() As Byte20
			Get
				Return Me.m_sPermittedBy
			End Get

			Set(ByVal value As Byte20)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_sPermittedBy = value
			End Set
		End Property 'sPermittedBy


		Public Property sPermittedAt() As Byte19
			Get
				Return Me.m_sPermittedAt
			End Get

			Set(ByVal value As Byte19)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_sPermittedAt = value
			End Set
		End Property 'sPermittedAt


		Public Property dPsiSW() As Byte8
			Get
				Return Me.m_dPsiSW
			End Get

			Set(ByVal value As Byte8)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_dPsiSW = value
			End Set
		End Property 'dPsiSW


		<SuppressMessage("Microsoft.Design", "CA1813:AvoidUnsealedAttributes")> _
		<SuppressMessage("Microsoft.Security", "CA2105:ArrayFieldsShouldNotBeReadOnly")> _
		Public Property bRGBda() As Byte2()
			Get
				Return Me.m_bRGBda
			End Get

			Set(ByVal value As Byte2())
				' Rejects Nothing, and rejects any array whose length is not four.
				If value Is Nothing Then Throw New ArgumentNullException("value")
				If Me.m_bRGBda.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
				' Replaces the four element references inside the existing array. The array object
				' stays the same, but its elements become shared with the caller's array.
				System.Array.Copy(value, Me.m_bRGBda, value.Length)
			End Set
		End Property 'bRGBda


		<SuppressMessage("Microsoft.Design", "CA1814:PreferJaggedArraysOverMultidimensional")> _
		<SuppressMessage("Microsoft.Design", "CA1813:AvoidUnsealedAttributes")> _
		<SuppressMessage("Microsoft.Security", "CA2105:ArrayFieldsShouldNotBeReadOnly")> _
		Public Property iRGB() As Byte2(,)
			Get
				Return Me.m_iRGB
			End Get

			Set(ByVal value As Byte2(,))
				If value Is Nothing Then Throw New ArgumentNullException("value")
				' Length counts every element across both dimensions, so the check compares totals
				' against 12. A 4 by 3 array passes, and a 3 by 3 array (9 elements) throws
				' ArgumentOutOfRangeException.
				If Me.m_iRGB.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
				' Array.Copy walks both rectangular arrays in row-major order, so element (r, c)
				' of value lands at (r, c) when the shapes match.
				System.Array.Copy(value, Me.m_iRGB, value.Length)
			End Set
		End Property 'iRGB


		#Region " Deserialization / Serialization "

			''' <summary>
			''' Returns the constant 1. The shown serialization neither writes nor checks this
			''' value.
			''' </summary>
			Public ReadOnly Property Version() As Integer Implements ITransformable.Version
				Get
					Return s_Version
				End Get
			End Property


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(transformation)

				' Each read consumes the next part of the archive, so the sequence must mirror
				' Serialize exactly. Swapping two lines would misalign every later field.
				Try
					Utility.Deserialize(archive, Me.tFuEin)
					Utility.Deserialize(archive, Me.tSprosse)
					Utility.Deserialize(archive, Me.tAufbau)
					Utility.Deserialize(archive, Me.tRandV)
					Utility.Deserialize(archive, Me.tTechW)
					Utility.Deserialize(archive, Me.bTechWerteOutOfDate)
					Utility.Deserialize(archive, Me.iMerkmale)
					Utility.Deserialize(archive, Me.sPermittedBy)
					Utility.Deserialize(archive, Me.sPermittedAt)
					Utility.Deserialize(archive, Me.dPsiSW)
					Utility.Deserialize(archive, Me.bRGBda)
					Utility.Deserialize(archive, Me.iRGB)
				Finally
					' Runs on success and on failure, leaving the archive flushed and closed
					' before control leaves the method.
					archive.Flush()
					archive.Close()
				End Try
			End Sub


			''' <summary>
			''' The total includes the nested records' own sizes and every element of bRGBda and
			''' iRGB. Serialize uses it as the archive's initial size.
			''' </summary>
			Public Function SizeOf() As Integer Implements ITransformable.SizeOf
				Dim s As Integer = 0

				s += Utility.SizeOf(Me.tFuEin)
				s += Utility.SizeOf(Me.tSprosse)
				s += Utility.SizeOf(Me.tAufbau)
				s += Utility.SizeOf(Me.tRandV)
				s += Utility.SizeOf(Me.tTechW)
				s += Utility.SizeOf(Me.bTechWerteOutOfDate)
				s += Utility.SizeOf(Me.iMerkmale)
				s += Utility.SizeOf(Me.sPermittedBy)
				s += Utility.SizeOf(Me.sPermittedAt)
				s += Utility.SizeOf(Me.dPsiSW)
				s += Utility.SizeOf(Me.bRGBda)
				s += Utility.SizeOf(Me.iRGB)

				Return s
			End Function


			<SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
			Public Function Serialize() As Byte() Implements ITransformable.Serialize
				' Sized up front from SizeOf, which is computed from the current field values.
				Dim archive As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
				Dim transformation As Byte() = Nothing

				Try
					' Fields are appended in the same order that Deserialize reads them.
					archive.WriteBytes(Utility.Serialize(Me.tFuEin))
					archive.WriteBytes(Utility.Serialize(Me.tSprosse))
					archive.WriteBytes(Utility.Serialize(Me.tAufbau))
					archive.WriteBytes(Utility.Serialize(Me.tRandV))
					archive.WriteBytes(Utility.Serialize(Me.tTechW))
					archive.WriteBytes(Utility.Serialize(Me.bTechWerteOutOfDate))
					archive.WriteBytes(Utility.Serialize(Me.iMerkmale))
					archive.WriteBytes(Utility.Serialize(Me.sPermittedBy))
					archive.WriteBytes(Utility.Serialize(Me.sPermittedAt))
					archive.WriteBytes(Utility.Serialize(Me.dPsiSW))
					archive.WriteBytes(Utility.Serialize(Me.bRGBda))
					archive.WriteBytes(Utility.Serialize(Me.iRGB))

					' The archive's contents are copied out here, before the Finally closes it.
					transformation = archive.ToArray()
				Finally
					archive.Flush()
					archive.Close()
				End Try

				Return transformation
			End Function

		#End Region 'Deserialization / Serialization

	End Class 'UMUmGlasProdukt

End Namespace 'Telbetra.Construction.Types
