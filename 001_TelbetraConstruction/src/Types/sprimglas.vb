' Holds one record of two FixedString fields around a Short and converts it to and from a byte
' array. Serialize asks SizeOf for the byte count to size an ArchiveStream, then writes the three
' fields in order. Deserialize, also run by the byte-array constructor, reads them back in that
' same order, so the three methods must list the fields identically. The FixedString setters keep
' each field at its declared width, which Clone also passes through.
Imports Telbetra.Construction.Text


Namespace Types

	Public NotInheritable Class sprimglas
		Implements ISimpleCloneable(Of sprimglas)
		Implements ITransformable


		''' <summary>
		''' Konstruktor
		''' </summary>
		''' <remarks></remarks>
		Public Sub New()
		End Sub


		''' <summary>
		''' Konstruktor
		''' </summary>
		''' <remarks></remarks>
		Public Sub New(transformation As Byte())
			Deserialize(transformation)
		End Sub


		''' <summary>
		''' Bezeichnung des Prismas
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>maschinengerecht, 20 Zeichen, ohne führende Blanks für sortieren</remarks>
		Public Property bez() As FixedString
			Get
				Return Me.m_bez
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				' The new FixedString takes the field's existing width of 20, not the length of
				' value.
				Me.m_bez = New FixedString(m_bez.Length, value)
			End Set
		End Property
		Private m_bez As New FixedString(20)

		''' <summary>
		''' Breite in mm als Ganzzahl
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property breite() As Short
			Get
				Return Me.m_breite
			End Get
			Set(ByVal value As Short)
				Me.m_breite = value
			End Set
		End Property
		Private m_breite As Short

		''' <summary>
		''' reserviert fuer weitere Daten
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property dummy() As FixedString
			Get
				Return Me.m_dummy
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				Me.m_dummy = New FixedString(m_dummy.Length, value)
			End Set
		End Property
		''' <summary>
		''' The width of 18 is fixed here and reused by the setter on every later assignment.
		''' </summary>
		Private m_dummy As New FixedString(18)


#Region "ITransformable Members"

		Private Const s_Version As Integer = 1


		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property


		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim ms As New Framework.IO.ArchiveStream(transformation)
			Try
				' The read order is bez, breite, dummy, matching Serialize. Changing one side
				' alone shifts every following field.
				Utility.Deserialize(ms, Me.bez)
				Utility.Deserialize(ms, Me.breite)
				Utility.Deserialize(ms, Me.dummy)
			Finally
				ms.Flush()
				ms.Close()
			End Try
		End Sub


#End Region


#Region "ISimpleCloneable(Of sprimglas) members"

		Public Function Clone() As sprimglas Implements ISimpleCloneable(Of sprimglas).Clone
			Dim result As New sprimglas()
			result.bez = Me.bez.Clone()
			result.breite = Me.breite
			' Both FixedString fields are cloned, then rewrapped by their setters, so the copy
			' shares neither with the original.
			result.dummy = Me.dummy.Clone()

			Return result
		End Function


#End Region


#Region "Methods"

		''' <summary>
		''' Liefert die benötigte Größe, um das Objekt zu serialisieren 
		''' </summary>
		''' <returns></returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Dim size As Integer
			size = 0

			size += Utility.SizeOf(Me.bez)
			size += Utility.SizeOf(Me.breite)
			size += Utility.SizeOf(Me.dummy)

			Return size
		End Function


		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is sized by SizeOf before writing, and the Finally block closes it
			' whether or not a write throws.
			Dim stream As New Framework.IO.ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing

			Try
				stream.WriteBytes(Utility.Serialize(Me.bez))
				stream.WriteBytes(Utility.Serialize(Me.breite))
				stream.WriteBytes(Utility.Serialize(Me.dummy))

				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return result
		End Function

#End Region

	End Class

End Namespace
