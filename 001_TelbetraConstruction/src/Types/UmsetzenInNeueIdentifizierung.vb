' Holds one UmsetzenInNeueIdentifizierung record of two Int16 numbers and four Char values, and
' turns it into a byte array and back through ArchiveStream. The Char values are the Alt and Neu
' pairs of AnfEcke and EndEcke. Serialize writes the fields in the order SizeOf counts them, and
' Deserialize, also used by the byte-array constructor, reads them in that order, so the three
' lists must stay in step. Because every field is a value type, the setters need no null checks
' and Clone copies the fields by plain assignment.
Imports Telbetra.Framework.IO


Namespace Types
	Public NotInheritable Class UmsetzenInNeueIdentifizierung
		Implements ISimpleCloneable(Of UmsetzenInNeueIdentifizierung)
		Implements ITransformable
		' data
		Private m_iZwNr As Int16
		Private m_iUrNr As Int16
		Private m_sAnfEckeAlt As Char
		Private m_sEndEckeAlt As Char
		Private m_sAnfEckeNeu As Char
		Private m_sEndEckeNeu As Char
		' constants
		Private Const s_Version As Int32 = &H1
		''' <summary>
		''' Leaves both numbers at 0 and all four Char fields at Chr(0), the language defaults.
		''' </summary>
		Public Sub New()
		End Sub
		''' <summary>
		''' Builds the record from bytes made by Serialize by forwarding to Deserialize.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			' forward to special method (necessary for deserialization constructors in derived classes)
			Me.Deserialize(transformation)
		End Sub
		' properties
		Public Property iZwNr As Int16
			Get
				Return m_iZwNr
			End Get
			Set(ByVal value As Int16)
				m_iZwNr = value
			End Set
		End Property
		Public Property iUrNr As Int16
			Get
				Return m_iUrNr
			End Get
			Set(ByVal value As Int16)
				m_iUrNr = value
			End Set
		End Property
		Public Property sAnfEckeAlt As Char
			Get
				Return m_sAnfEckeAlt
			End Get
			Set(ByVal value As Char)
				m_sAnfEckeAlt = value
			End Set
		End Property
		Public Property sEndEckeAlt As Char
			Get
				Return m_sEndEckeAlt
			End Get
			Set(ByVal value As Char)
				m_sEndEckeAlt = value
			End Set
		End Property
		Public Property sAnfEckeNeu As Char
			Get
				Return m_sAnfEckeNeu
			End Get
			Set(ByVal value As Char)
				m_sAnfEckeNeu = value
			End Set
		End Property
		Public Property sEndEckeNeu As Char
			Get
				Return m_sEndEckeNeu
			End Get
			Set(ByVal value As Char)
				m_sEndEckeNeu = value
			End Set
		End Property
		Public ReadOnly Property Version As Int32 Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As ArchiveStream = New ArchiveStream(transformation)
			Try
				' Fields are read in the order Serialize writes them; reordering either side
				' misaligns every field that follows.
				Utility.Deserialize(stream, iZwNr)
				Utility.Deserialize(stream, iUrNr)
				Utility.Deserialize(stream, sAnfEckeAlt)
				Utility.Deserialize(stream, sEndEckeAlt)
				Utility.Deserialize(stream, sAnfEckeNeu)
				Utility.Deserialize(stream, sEndEckeNeu)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub
		' ISimpleCloneable<UmsetzenInNeueIdentifizierung> methods
		Public Function Clone() As UmsetzenInNeueIdentifizierung Implements ISimpleCloneable(Of UmsetzenInNeueIdentifizierung).Clone
			Dim newInstance As UmsetzenInNeueIdentifizierung = New UmsetzenInNeueIdentifizierung()
			' Plain assignment is enough, since copies of Int16 and Char values share nothing with
			' this instance.
			newInstance.iZwNr = iZwNr
			newInstance.iUrNr = iUrNr
			newInstance.sAnfEckeAlt = sAnfEckeAlt
			newInstance.sEndEckeAlt = sEndEckeAlt
			newInstance.sAnfEckeNeu = sAnfEckeNeu
			newInstance.sEndEckeNeu = sEndEckeNeu
			' job done
			Return newInstance
		End Function
		' object methods
		Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
			Dim size As Int32 = 0
			size += Utility.SizeOf(iZwNr)
			size += Utility.SizeOf(iUrNr)
			size += Utility.SizeOf(sAnfEckeAlt)
			size += Utility.SizeOf(sEndEckeAlt)
			size += Utility.SizeOf(sAnfEckeNeu)
			size += Utility.SizeOf(sEndEckeNeu)
			Return size
		End Function
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' SizeOf gives the stream's length up front, so a new field must be added to SizeOf as
			' well as to Serialize and Deserialize.
			Dim stream As ArchiveStream = New ArchiveStream(SizeOf())
			Dim transformation As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(iZwNr))
				stream.WriteBytes(Utility.Serialize(iUrNr))
				stream.WriteBytes(Utility.Serialize(sAnfEckeAlt))
				stream.WriteBytes(Utility.Serialize(sEndEckeAlt))
				stream.WriteBytes(Utility.Serialize(sAnfEckeNeu))
				stream.WriteBytes(Utility.Serialize(sEndEckeNeu))
				' The array is captured before Finally closes the stream. If a write throws, the
				' stream is still closed and the exception reaches the caller instead of a result.
				transformation = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return transformation
		End Function
	End Class
End Namespace
