Namespace Types

	''' <summary>
	''' Sort entry of three Short values: level, rank within that level, and an index. There is no
	''' Equals override, so two instances compare by reference.
	''' </summary>
	Public NotInheritable Class sortfeld
		Implements ISimpleCloneable(Of sortfeld)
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
			' The bytes must hold ebene, rang and ind in that order, as written by Serialize.
			Deserialize(transformation)
		End Sub


		''' <summary>
		''' Ebene der Sortierung 0..SRTFLDMAXLEN 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>Hinweis: Sinnvoll ist es die Sortierung von hinten anzufangen, da die letzte Ebene zuerst angeschaut wird</remarks>
		Public Property ebene() As Short
			Get
				Return Me.m_ebene
			End Get
			Set(ByVal value As Short)
				Me.m_ebene = value
			End Set
		End Property
		Private m_ebene As Short


		''' <summary>
		''' Rang innerhalb der Ebene 0..SRTMAX
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property rang() As Short
			Get
				Return Me.m_rang
			End Get
			Set(ByVal value As Short)
				Me.m_rang = value
			End Set
		End Property
		Private m_rang As Short


		''' <summary>
		''' Indexierte Feldname in Abhängigkeit von der Ebene 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property ind() As Short
			Get
				Return Me.m_ind
			End Get
			Set(ByVal value As Short)
				Me.m_ind = value
			End Set
		End Property
		Private m_ind As Short


#Region "ITransformable Members"

		''' <summary>
		''' This version number is not part of the byte form, so a change in field order or type
		''' leaves no trace in stored data.
		''' </summary>
		Private Const s_Version As Integer = 1


		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property


		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim ms As New Framework.IO.ArchiveStream(transformation)
			Try
				' The read order must stay in step with Serialize and SizeOf. A change in one
				' needs the same change in both others.
				Utility.Deserialize(ms, Me.ebene)
				Utility.Deserialize(ms, Me.rang)
				Utility.Deserialize(ms, Me.ind)
			Finally
				ms.Flush()
				ms.Close()
			End Try
		End Sub


#End Region


#Region "ISimpleCloneable(Of sortfeld) members"

		Public Function Clone() As sortfeld Implements ISimpleCloneable(Of sortfeld).Clone
			Dim result As New sortfeld()
			result.ebene = Me.ebene
			result.rang = Me.rang
			result.ind = Me.ind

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

			size += Utility.SizeOf(Me.ebene)
			size += Utility.SizeOf(Me.rang)
			size += Utility.SizeOf(Me.ind)

			Return size
		End Function


		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is sized from SizeOf, which must list the same three fields as the writes
			' below.
			Dim stream As New Framework.IO.ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing

			Try
				stream.WriteBytes(Utility.Serialize(Me.ebene))
				stream.WriteBytes(Utility.Serialize(Me.rang))
				stream.WriteBytes(Utility.Serialize(Me.ind))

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
