' Holds seven header values (one character, one 32-bit integer and five shorts) with cloning and
' byte conversion through ArchiveStream. Serialize writes modus, lfdnr, adr, laenge, anzahl, platz
' and zeiger in that order into a stream sized by SizeOf. Deserialize and the byte-array
' constructor read them back in the same order. Clone is a flat field-by-field copy, since every
' field is a value type.
Imports Telbetra.Construction.Types

Namespace Types

	Public NotInheritable Class pufferheader
		Implements ISimpleCloneable(Of pufferheader), ITransformable

#Region "Constants"

		''' <summary>
		''' Reported only through Version. No version marker is written into the bytes, so a change
		''' to the field list or the field types cannot be detected from the data.
		''' </summary>
		Private Const s_Version As Integer = 1

#End Region

#Region "Constructors"

		Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' Field values come only from the stream. Any exception from Deserialize propagates out of
		''' New, so no object is produced.
		''' </summary>
		Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

#End Region

#Region "Fields"

		Private m_modus As Char
		Private m_lfdnr As Short
		''' <summary>
		''' This is the only Integer field, and its width differs from the Short fields around it.
		''' Changing its type shifts the position of every field read after it.
		''' </summary>
		Private m_adr As Integer
		Private m_laenge As Short
		Private m_anzahl As Short
		Private m_platz As Short
		Private m_zeiger As Short

#End Region

#Region "Properties"

		Public Property modus() As Char
			Get
				Return m_modus
			End Get
			Set(ByVal Value As Char)
				m_modus = Value
			End Set
		End Property

		Public Property lfdnr() As Short
			Get
				Return m_lfdnr
			End Get
			Set(ByVal Value As Short)
				m_lfdnr = Value
			End Set
		End Property

		Public Property adr() As Integer
			Get
				Return m_adr
			End Get
			Set(ByVal Value As Integer)
				m_adr = Value
			End Set
		End Property

		Public Property laenge() As Short
			Get
				Return m_laenge
			End Get
			Set(ByVal Value As Short)
				m_laenge = Value
			End Set
		End Property

		Public Property anzahl() As Short
			Get
				Return m_anzahl
			End Get
			Set(ByVal Value As Short)
				m_anzahl = Value
			End Set
		End Property

		Public Property platz() As Short
			Get
				Return m_platz
			End Get
			Set(ByVal Value As Short)
				m_platz = Value
			End Set
		End Property

		Public Property zeiger() As Short
			Get
				Return m_zeiger
			End Get
			Set(ByVal Value As Short)
				m_zeiger = Value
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
		''' Each read advances the stream, so where a field starts depends on the sizes of all
		''' fields before it. For example, adr, third in line, decides where laenge begins. Flush
		''' and Close in Finally run even when a read throws.
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, Me.modus)
				Utility.Deserialize(stream, Me.lfdnr)
				Utility.Deserialize(stream, Me.adr)
				Utility.Deserialize(stream, Me.laenge)
				Utility.Deserialize(stream, Me.anzahl)
				Utility.Deserialize(stream, Me.platz)
				Utility.Deserialize(stream, Me.zeiger)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

#End Region

#Region "ISimpleCloneable Members"

		Public Function Clone() As pufferheader Implements ISimpleCloneable(Of pufferheader).Clone
			Dim other As New pufferheader()
			With other
				.modus = Me.modus
				.lfdnr = Me.lfdnr
				.adr = Me.adr
				.laenge = Me.laenge
				.anzahl = Me.anzahl
				.platz = Me.platz
				.zeiger = Me.zeiger
			End With
			Return other
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 _
				 + Utility.SizeOf(Me.modus) _
				 + Utility.SizeOf(Me.lfdnr) _
				 + Utility.SizeOf(Me.adr) _
				 + Utility.SizeOf(Me.laenge) _
				 + Utility.SizeOf(Me.anzahl) _
				 + Utility.SizeOf(Me.platz) _
				 + Utility.SizeOf(Me.zeiger)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim result As Byte() = Nothing
			' The capacity comes from SizeOf, which must list exactly the fields written below.
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
			Try
				stream.WriteBytes(Utility.Serialize(Me.modus))
				stream.WriteBytes(Utility.Serialize(Me.lfdnr))
				stream.WriteBytes(Utility.Serialize(Me.adr))
				stream.WriteBytes(Utility.Serialize(Me.laenge))
				stream.WriteBytes(Utility.Serialize(Me.anzahl))
				stream.WriteBytes(Utility.Serialize(Me.platz))
				stream.WriteBytes(Utility.Serialize(Me.zeiger))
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
