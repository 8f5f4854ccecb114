' Holds one colour entry: three descriptive strings, a two-dimensional Short table and a Boolean
' array. The constructor gives both arrays their start values. Clone copies the strings and the
' array contents into the new instance's own arrays, so the copy shares no array with the
' original.
Namespace Types

	Public NotInheritable Class SprFarben56
		Implements ISimpleCloneable(Of SprFarben56)


		Public Sub New()
			' Both arrays are passed to Utility.Initialize with their start values before any
			' caller sees them.
			Utility.Initialize(Of Short)(Me.iRGB, 0)
			Utility.Initialize(Of Boolean)(Me.bRGBda, False)
		End Sub


		''' <summary>
		''' Bez der kurzen Farbe
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property sKbez() As String
			Get
				Return Me.m_sKbez
			End Get
			Set(ByVal value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				Me.m_sKbez = value
			End Set
		End Property
		Private m_sKbez As String = String.Empty


		''' <summary>
		''' Bez gesamt
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property sLbez() As String
			Get
				Return Me.m_sLbez
			End Get
			Set(ByVal value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				Me.m_sLbez = value
			End Set
		End Property
		Private m_sLbez As String = String.Empty


		Public Property sRAL() As String
			Get
				Return Me.m_sRAL
			End Get
			Set(ByVal value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				Me.m_sRAL = value
			End Set
		End Property
		Private m_sRAL As String = String.Empty


		''' <summary>
		''' RGB Werte außen, innen, Sprosse bzw. Prisma
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property iRGB() As Short(,)
			Get
				Return Me.m_iRGB
			End Get
			Set(ByVal value As Short(,))
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				' Only the total element count is checked, not the shape. For example, a 4 x 3
				' array also has 12 elements, passes this check, and is copied in row-major order
				' into the 3 x 4 field.
				If Me.m_iRGB.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_iRGB, value.Length)
			End Set
		End Property
		''' <summary>
		''' The bounds 2 and 3 give 3 rows of 4 columns, 12 elements in all.
		''' </summary>
		Private m_iRGB(2, 3) As Short


		''' <summary>
		''' RGB Farbe gibt es
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property bRGBda() As Boolean()
			Get
				Return Me.m_bRGBda
			End Get
			Set(ByVal value As Boolean())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				If Me.m_bRGBda.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_bRGBda, value.Length)
			End Set
		End Property
		Private m_bRGBda(2) As Boolean


#Region "ISimpleCloneable(Of SprFarben56) Members"

		''' <summary>
		''' Erzeugt eine Kopie
		''' </summary>
		''' <remarks></remarks>
		Public Function Clone() As SprFarben56 Implements ISimpleCloneable(Of SprFarben56).Clone
			Dim result As New SprFarben56()

			result.sKbez = Me.sKbez
			result.sLbez = Me.sLbez
			result.sRAL = Me.sRAL

			' Array.Copy treats the two-dimensional arrays as one flat row-major run of 12 values
			' and writes into the clone's existing array.
			Array.Copy(Me.iRGB, result.iRGB, Me.iRGB.Length)
			Array.Copy(Me.bRGBda, result.bRGBda, Me.bRGBda.Length)

			Return result
		End Function

#End Region


	End Class

End Namespace
