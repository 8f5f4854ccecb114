' Pairs a Single with an echtkoord and gives them cloning and byte conversion: SizeOf adds the two
' encoded sizes, Serialize writes swi then koord into a stream of that size, and Deserialize reads
' them back in the same order.
Imports Telbetra.Framework

Namespace Types
Public NotInheritable Class segmentlinie
	Implements ISimpleCloneable(Of segmentlinie)
	Implements ITransformable

#Region "Declarations"
	Private m_swi As Single
	Private m_koord As New echtkoord
	Private Const s_Version As Integer = 1
#End Region

#Region "Constructors"
	Public Sub New()
	End Sub

	Public Sub New(transformation() As Byte)
		Deserialize(transformation)
	End Sub
#End Region

#Region "Properties"
	Public Property swi As Single
		Get
			Return m_swi
		End Get
		Set(ByVal value As Single)
			m_swi = value
		End Set
	End Property

	''' <summary>
	''' The setter keeps the passed instance rather than copying it, so two objects assigned the
	''' same coordinate share it; Clone avoids that by cloning koord.
	''' </summary>
	Public Property koord As echtkoord
		Get
			Return m_koord
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_koord = value
			End If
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
			Utility.Deserialize(a, swi)
			Utility.Deserialize(a, koord)
		Finally
			a.Flush()
			a.Close()
		End Try
	End Sub

	Public Function Clone() As segmentlinie Implements ISimpleCloneable(Of segmentlinie).Clone
		Return New segmentlinie With {.swi = swi, .koord = koord.Clone}
	End Function

	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Return 0 + _
			Utility.SizeOf(Of Single)(swi) + _
			Utility.SizeOf(koord)
	End Function

	''' <summary>
	''' If either write throws, the Finally block still flushes and closes the stream and the
	''' exception propagates, so no partial array is returned.
	''' </summary>
	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim result As Byte() = Nothing
		Dim a As New IO.ArchiveStream(SizeOf)
		Try
			a.WriteBytes(Utility.Serialize(Of Single)(swi))
			a.WriteBytes(Utility.Serialize(koord))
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
