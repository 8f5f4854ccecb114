' Carries four single-precision values, copies them by Clone, and converts them to and from a byte
' array through ArchiveStream. Serialize writes eBreite, eHoehe, eFlaeche and eGewicht in that
' order into a stream sized by SizeOf. Deserialize reads them back in that same order, so the
' three methods must list the same fields in the same sequence. The constructor that takes bytes
' fills the object by calling Deserialize directly.
Imports Telbetra.Construction.Types

Namespace Types

	Public NotInheritable Class PruefWerte
		Implements ISimpleCloneable(Of PruefWerte), ITransformable

#Region "Constants"

		''' <summary>
		''' Reported through Version only. Serialize does not write it into the bytes, so the data
		''' itself carries no marker that tells versions apart.
		''' </summary>
		Private Const s_Version As Integer = 1

#End Region

#Region "Constructors"

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

#End Region

#Region "Fields"

		Private m_eBreite As Single
		Private m_eHoehe As Single
		Private m_eFlaeche As Single
		Private m_eGewicht As Single

#End Region

#Region "Properties"

		Public Property eBreite() As Single
			Get
				Return m_eBreite
			End Get
			Set(ByVal Value As Single)
				m_eBreite = Value
			End Set
		End Property

		Public Property eHoehe() As Single
			Get
				Return m_eHoehe
			End Get
			Set(ByVal Value As Single)
				m_eHoehe = Value
			End Set
		End Property

		Public Property eFlaeche() As Single
			Get
				Return m_eFlaeche
			End Get
			Set(ByVal Value As Single)
				m_eFlaeche = Value
			End Set
		End Property

		Public Property eGewicht() As Single
			Get
				Return m_eGewicht
			End Get
			Set(ByVal Value As Single)
				m_eGewicht = Value
			End Set
		End Property

#End Region

#Region "ctors() and finalizers"
#End Region

#Region "Private variables and methods"
#End Region

#Region "Methods"
#End Region

#Region "Base class method overrides"
#End Region

#Region "ITransformable"

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' The stream is flushed and closed in Finally, so it is released even when a read throws
		''' partway, and the exception still reaches the caller.
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, Me.eBreite)
				Utility.Deserialize(stream, Me.eHoehe)
				Utility.Deserialize(stream, Me.eFlaeche)
				Utility.Deserialize(stream, Me.eGewicht)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

#End Region

#Region "ISimpleCloneable Members"

		Public Function Clone() As PruefWerte Implements ISimpleCloneable(Of PruefWerte).Clone
			Dim other As New PruefWerte()
			With other
				.eBreite = Me.eBreite
				.eHoehe = Me.eHoehe
				.eFlaeche = Me.eFlaeche
				.eGewicht = Me.eGewicht
			End With
			Return other
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 _
				+ Utility.SizeOf(Me.eBreite) _
				+ Utility.SizeOf(Me.eHoehe) _
				+ Utility.SizeOf(Me.eFlaeche) _
				+ Utility.SizeOf(Me.eGewicht)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim result As Byte() = Nothing
			' SizeOf gives the stream its capacity up front, so it has to count every value
			' written below.
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
			Try
				stream.WriteBytes(Utility.Serialize(Me.eBreite))
				stream.WriteBytes(Utility.Serialize(Me.eHoehe))
				stream.WriteBytes(Utility.Serialize(Me.eFlaeche))
				stream.WriteBytes(Utility.Serialize(Me.eGewicht))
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
