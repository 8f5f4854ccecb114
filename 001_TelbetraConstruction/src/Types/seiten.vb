' Holds two Shorts, anzecken and ptr, with cloning and byte conversion: Serialize writes them in
' that order into a stream sized by SizeOf, and Deserialize reads them back in the same order.
Imports Telbetra.Framework

Namespace Types
Public NotInheritable Class seiten
	Implements ISimpleCloneable(Of seiten)
	Implements ITransformable

#Region "Declarations"
	Private m_anzecken As Short
	Private m_ptr As Short
	Private Const s_Version As Integer = 1
#End Region

#Region "Constructors"
	''' <summary>
	''' Both Shorts start at zero here; the byte-array constructor takes its values from Deserialize
	''' instead.
	''' </summary>
	Public Sub New()
	End Sub

	Public Sub New(transformation() As Byte)
		Deserialize(transformation)
	End Sub
#End Region

#Region "Properties"
	Public Property anzecken As Short
		Get
			Return m_anzecken
		End Get
		Set(ByVal value As Short)
			m_anzecken = value
		End Set
	End Property

	Public Property ptr As Short
		Get
			Return m_ptr
		End Get
		Set(ByVal value As Short)
			m_ptr = value
		End Set
	End Property
#End Region

#Region "Interfaces"

	Public ReadOnly Property Version As Integer Implements ITransformable.Version
		Get
			Return s_Version
		End Get
	End Property

	Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
		Dim a As New IO.ArchiveStream(transformation)
		Try
			Utility.Deserialize(a, anzecken)
			Utility.Deserialize(a, ptr)
		Finally
			a.Flush()
			a.Close()
		End Try
	End Sub

	''' <summary>
	''' Both members are value types, so copying them through the object initializer already yields
	''' a fully independent copy.
	''' </summary>
	Public Function Clone() As seiten Implements ISimpleCloneable(Of seiten).Clone
		Return New seiten With {.anzecken = anzecken, .ptr = ptr}
	End Function

	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Return 0 + _
			Utility.SizeOf(Of Short)(anzecken) + _
			Utility.SizeOf(Of Short)(ptr)
	End Function

	''' <summary>
	''' The Version value is not among the bytes written, so the stream carries only the two Shorts.
	''' </summary>
	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim result() As Byte = Nothing
		Dim a As New IO.ArchiveStream(SizeOf)
		Try
			a.WriteBytes(Utility.Serialize(Of Short)(anzecken))
			a.WriteBytes(Utility.Serialize(Of Short)(ptr))
			result = a.ToArray
		Finally
			a.Flush()
			a.Close()
		End Try
		Return result
	End Function
#End Region

End Class
End Namespace
