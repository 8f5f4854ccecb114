' Holds yLage and yArt, a three-element eMass array and an sText value, and turns them into a byte
' array and back. SizeOf sizes the stream for Serialize, which writes yLage, yArt, eMass and sText
' in that order, and Deserialize reads them back in the same order. Clone uses the default
' constructor to get a prepared eMass array and then fills the new instance with cloned values.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
	Public NotInheritable Class UMnutfalzAusw
		Implements ISimpleCloneable(Of UMnutfalzAusw), ITransformable

		Public Sub New()
			' eMass is the only array, so it is the only field passed to Utility.Initialize.
			Utility.Initialize(eMass)
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		Private m_yLage As New Byte1
		''' <summary>
		'''  Lage
		''' </summary>
		Public Property yLage() As Byte1
			Get
				Return m_yLage
			End Get
			Set(ByVal value As Byte1)
				' There is no null check here, unlike the eMass and sText setters, so Nothing is
				' stored as given.
				m_yLage = value
			End Set
		End Property

		Private m_yArt As New Byte1
		''' <summary>
		'''  Art
		''' </summary>
		Public Property yArt() As Byte1
			Get
				Return m_yArt
			End Get
			Set(ByVal value As Byte1)
				m_yArt = value
			End Set
		End Property

		''' <summary>
		''' An upper bound of 2 declares three elements, so the eMass setter accepts only three.
		''' </summary>
		Private m_eMass(2) As Byte4
		''' <summary>
		'''  Nutfalzmaße
		''' </summary>
		Public Property eMass() As Byte4()
			Get
				Return m_eMass
			End Get
			Set(ByVal value() As Byte4)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				' A wrong length is rejected. The right one has its element references copied into
				' the existing array.
				If (m_eMass.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
				System.Array.Copy(value, m_eMass, value.Length)
			End Set
		End Property

		Private m_sText As New Byte20
		''' <summary>
		'''  Kommentar
		''' </summary>
		Public Property sText() As Byte20
			Get
				Return m_sText
			End Get
			Set(ByVal value As Byte20)
				If (value Is Nothing) Then Throw New ArgumentNullException("value")
				m_sText = value
			End Set
		End Property

		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim iArchiveStream As ArchiveStream = New ArchiveStream(transformation)
			Try
				' The reading order must match Serialize: yLage, yArt, eMass, then sText.
				Utility.Deserialize(iArchiveStream, yLage)
				Utility.Deserialize(iArchiveStream, yArt)
				Utility.Deserialize(iArchiveStream, eMass)
				Utility.Deserialize(iArchiveStream, sText)
			Finally
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
		End Sub

		Public Function Clone() As UMnutfalzAusw Implements ISimpleCloneable(Of UMnutfalzAusw).Clone
			Dim iClone As UMnutfalzAusw = New UMnutfalzAusw()
			' The single fields are copied by calling Clone on each current value.
			iClone.yLage = Me.yLage.Clone()
			iClone.yArt = Me.yArt.Clone()
			' eMass goes through Utility.Clone into the clone's own three-element array.
			Utility.Clone(Me.eMass, iClone.eMass)
			iClone.sText = Me.sText.Clone()
			Return iClone
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return _
				 (0) _
				+Utility.SizeOf(yLage) _
				+Utility.SizeOf(yArt) _
				+Utility.SizeOf(eMass) _
				+Utility.SizeOf(sText)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The buffer size comes from SizeOf, so its field list must match the writes below.
			Dim iArchiveStream As ArchiveStream = New ArchiveStream(SizeOf())
			Dim serialized() As Byte = Nothing
			Try
				iArchiveStream.WriteBytes(Utility.Serialize(yLage))
				iArchiveStream.WriteBytes(Utility.Serialize(yArt))
				iArchiveStream.WriteBytes(Utility.Serialize(eMass))
				iArchiveStream.WriteBytes(Utility.Serialize(sText))
				serialized = iArchiveStream.ToArray()
			Finally
				iArchiveStream.Flush()
				iArchiveStream.Close()
			End Try
			Return serialized
		End Function
	End Class
End Namespace
