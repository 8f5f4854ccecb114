' Bundles three Short values, a nested Segmentzusatz, a Boolean and a bildkoord into one record
' that can be cloned or converted to and from bytes. Serialization nests: SizeOf and Serialize
' pass the two object members to Utility as whole values. Deserialize reads all six members back
' in the same order they are written. Clone copies the Shorts and the Boolean and clones both
' object members, so the copy shares no nested state.
Imports Telbetra.Framework

Namespace Types
Public NotInheritable Class SegmentBearbeitung
	Implements ISimpleCloneable(Of SegmentBearbeitung)
	Implements ITransformable

#Region "Declarations"
	Private m_iOrdner As Short
	Private m_iProfil As Short
	Private m_iLfdNr As Short
	''' <summary>
	''' Created with Segmentzusatz's parameterless constructor, so a new record already carries a
	''' nested object with initialized arrays; the setter below refuses Nothing to keep it non-null.
	''' </summary>
	Private m_tZusatz As New Segmentzusatz
	Private m_bVerbund As Boolean
	Private m_tKlick As New bildkoord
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
	Public Property iOrdner As Short
		Get
			Return m_iOrdner
		End Get
		Set(ByVal value As Short)
			m_iOrdner = value
		End Set
	End Property

	Public Property iProfil As Short
		Get
			Return m_iProfil
		End Get
		Set(ByVal value As Short)
			m_iProfil = value
		End Set
	End Property

	Public Property iLfdNr As Short
		Get
			Return m_iLfdNr
		End Get
		Set(ByVal value As Short)
			m_iLfdNr = value
		End Set
	End Property

	Public Property tZusatz As Segmentzusatz
		Get
			Return m_tZusatz
		End Get
		Set(ByVal value As Segmentzusatz)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_tZusatz = value
			End If
		End Set
	End Property

	Public Property bVerbund As Boolean
		Get
			Return m_bVerbund
		End Get
		Set(ByVal value As Boolean)
			m_bVerbund = value
		End Set
	End Property

	Public Property tKlick As bildkoord
		Get
			Return m_tKlick
		End Get
		Set(ByVal value As bildkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_tKlick = value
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

	''' <summary>
	''' The read order iOrdner, iProfil, iLfdNr, tZusatz, bVerbund, tKlick mirrors Serialize. The
	''' nested record is read in the middle of the sequence, so any layout change inside
	''' Segmentzusatz also changes where bVerbund and tKlick start here.
	''' </summary>
	Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
		Dim a As New IO.ArchiveStream(transformation)
		Try
			Utility.Deserialize(a, iOrdner)
			Utility.Deserialize(a, iProfil)
			Utility.Deserialize(a, iLfdNr)
			Utility.Deserialize(a, tZusatz)
			Utility.Deserialize(a, bVerbund)
			Utility.Deserialize(a, tKlick)
		Finally
			a.Flush()
			a.Close()
		End Try
	End Sub

	Public Function Clone() As SegmentBearbeitung Implements ISimpleCloneable(Of SegmentBearbeitung).Clone
		Return New SegmentBearbeitung With _
		{.iOrdner = iOrdner, _
		 .iProfil = iProfil, _
		 .iLfdNr = iLfdNr, _
		 .tZusatz = tZusatz.Clone, _
		 .bVerbund = bVerbund, _
		 .tKlick = tKlick.Clone}
	End Function

	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Return 0 + _
			Utility.SizeOf(Of Short)(iOrdner) + _
			Utility.SizeOf(Of Short)(iProfil) + _
			Utility.SizeOf(Of Short)(iLfdNr) + _
			Utility.SizeOf(tZusatz) + _
			Utility.SizeOf(Of Boolean)(bVerbund) + _
			Utility.SizeOf(tKlick)
	End Function

	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim result As Byte() = Nothing
		' The stream starts with the size from SizeOf, which counts the nested records through
		' Utility.SizeOf, so SizeOf must stay in step with the members written here.
		Dim a As New IO.ArchiveStream(SizeOf)
		Try
			a.WriteBytes(Utility.Serialize(Of Short)(iOrdner))
			a.WriteBytes(Utility.Serialize(Of Short)(iProfil))
			a.WriteBytes(Utility.Serialize(Of Short)(iLfdNr))
			a.WriteBytes(Utility.Serialize(tZusatz))
			a.WriteBytes(Utility.Serialize(bVerbund))
			a.WriteBytes(Utility.Serialize(tKlick))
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
