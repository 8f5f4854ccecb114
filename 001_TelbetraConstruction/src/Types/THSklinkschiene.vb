' Holds a record of Char, Single and FixedString fields and converts it to and from a byte array
' through ITransformable. Serialize writes the thirteen properties in a fixed order into an
' ArchiveStream sized by SizeOf. Deserialize, also reached from the byte-array constructor, reads
' them back in the same order. All three methods must list the same properties in the same
' sequence, or the bytes no longer line up. The FixedString setters keep each text at its declared
' length, and Clone builds a copy with its own FixedString objects.
Option Explicit On
Imports Telbetra.Framework

Namespace Types
	Public NotInheritable Class THSklinkschiene
		Implements ISimpleCloneable(Of THSklinkschiene), ITransformable

#Region "Felder"

		Private m_kz As Char
		''' <summary>
		''' The declared lengths (30, 5, 5, 5, 20) are kept by the setters, which rebuild each
		''' incoming value with the current field's Length, so every field keeps the length set here
		''' after any assignment.
		''' </summary>
		Private m_bez As New Text.FixedString(30)
		Private m_breite As Single
		Private m_elprf As Single
		Private m_bezugklink As Char
		Private m_masskette As Char
		Private m_wertkette As New Text.FixedString(5)
		Private m_klinkriegel As Char
		Private m_wertFalz As New Text.FixedString(5)
		Private m_wertPfosten As New Text.FixedString(5)
		Private m_artnr As New Text.FixedString(20)
		Private m_Verschnitt As Single
		Private m_Preis As Single

		''' <summary>
		''' Reported through the Version property. It is a constant, and Serialize does not write it
		''' into the bytes.
		''' </summary>
		Private Const s_Version As Integer = 1

#End Region

#Region "Konstruktor"

		Public Sub New()
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			' Field initializers run before this constructor body, so the FixedString fields
			' already exist at their declared lengths when Deserialize fills them.
			Deserialize(transformation)
		End Sub

#End Region

#Region "Eigenschaften"

		Public Property kz() As Char
			Get
				Return m_kz
			End Get
			Set(ByVal value As Char)
				m_kz = value
			End Set
		End Property

		Public Property bez() As Text.FixedString
			Get
				Return m_bez
			End Get
			Set(ByVal value As Text.FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_bez = New Text.FixedString(m_bez.Length, value)
			End Set
		End Property

		Public Property breite() As Single
			Get
				Return m_breite
			End Get
			Set(ByVal value As Single)
				m_breite = value
			End Set
		End Property

		Public Property elprf() As Single
			Get
				Return m_elprf
			End Get
			Set(ByVal value As Single)
				m_elprf = value
			End Set
		End Property

		Public Property bezugklink() As Char
			Get
				Return m_bezugklink
			End Get
			Set(ByVal value As Char)
				m_bezugklink = value
			End Set
		End Property

		Public Property masskette() As Char
			Get
				Return m_masskette
			End Get
			Set(ByVal value As Char)
				m_masskette = value
			End Set
		End Property

		Public Property wertkette() As Text.FixedString
			Get
				Return m_wertkette
			End Get
			Set(ByVal value As Text.FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_wertkette = New Text.FixedString(m_wertkette.Length, value)
			End Set
		End Property

		Public Property klinkriegel() As Char
			Get
				Return m_klinkriegel
			End Get
			Set(ByVal value As Char)
				m_klinkriegel = value
			End Set
		End Property

		Public Property wertFalz() As Text.FixedString
			Get
				Return m_wertFalz
			End Get
			Set(ByVal value As Text.FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_wertFalz = New Text.FixedString(m_wertFalz.Length, value)
			End Set
		End Property

		Public Property wertPfosten() As Text.FixedString
			Get
				Return m_wertPfosten
			End Get
			Set(ByVal value As Text.FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_wertPfosten = New Text.FixedString(m_wertPfosten.Length, value)
			End Set
		End Property

		Public Property artnr() As Text.FixedString
			Get
				Return m_artnr
			End Get
			Set(ByVal value As Text.FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_artnr = New Text.FixedString(m_artnr.Length, value)
			End Set
		End Property

		Public Property Verschnitt() As Single
			Get
				Return m_Verschnitt
			End Get
			Set(ByVal value As Single)
				m_Verschnitt = value
			End Set
		End Property

		Public Property Preis() As Single
			Get
				Return m_Preis
			End Get
			Set(ByVal value As Single)
				m_Preis = value
			End Set
		End Property

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

#End Region

#Region "Methoden"

		''' <summary>
		''' Reads the properties in the same order Serialize writes them, so the byte array must
		''' follow that exact layout.
		''' </summary>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim stream As New IO.ArchiveStream(transformation)
			' If a read fails, the Finally block still closes the stream and the exception
			' propagates. Properties read before the failure keep their new values, and the later
			' ones keep their old values.
			Try
				Utility.Deserialize(stream, kz)
				Utility.Deserialize(stream, bez)
				Utility.Deserialize(stream, breite)
				Utility.Deserialize(stream, elprf)
				Utility.Deserialize(stream, bezugklink)
				Utility.Deserialize(stream, masskette)
				Utility.Deserialize(stream, wertkette)
				Utility.Deserialize(stream, klinkriegel)
				Utility.Deserialize(stream, wertFalz)
				Utility.Deserialize(stream, wertPfosten)
				Utility.Deserialize(stream, artnr)
				Utility.Deserialize(stream, Verschnitt)
				Utility.Deserialize(stream, Preis)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		Public Function Clone() As THSklinkschiene Implements ISimpleCloneable(Of THSklinkschiene).Clone
			' Each FixedString is cloned and then passed through its setter, which makes another
			' new FixedString at the declared length, so the copy shares no FixedString with this
			' instance. The Char and Single members are copied by value.
			Return New THSklinkschiene With {.kz = kz, .bez = bez.Clone, .breite = breite, .elprf = elprf,
				.bezugklink = bezugklink, .masskette = masskette, .wertkette = wertkette.Clone, .klinkriegel = klinkriegel,
				.wertFalz = wertFalz.Clone, .wertPfosten = wertPfosten.Clone, .artnr = artnr.Clone, .Verschnitt = Verschnitt, .Preis = Preis}
		End Function

		''' <summary>
		''' Adds up the per-property sizes in the same order as Serialize. Serialize passes this
		''' total to the ArchiveStream constructor, so any property written there must also be
		''' counted here.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Dim result As Integer = 0

			result += Utility.SizeOf(kz)
			result += Utility.SizeOf(bez)
			result += Utility.SizeOf(breite)
			result += Utility.SizeOf(elprf)
			result += Utility.SizeOf(bezugklink)
			result += Utility.SizeOf(masskette)
			result += Utility.SizeOf(wertkette)
			result += Utility.SizeOf(klinkriegel)
			result += Utility.SizeOf(wertFalz)
			result += Utility.SizeOf(wertPfosten)
			result += Utility.SizeOf(artnr)
			result += Utility.SizeOf(Verschnitt)
			result += Utility.SizeOf(Preis)

			Return result
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim stream As New IO.ArchiveStream(SizeOf())
			Dim result() As Byte = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(kz))
				stream.WriteBytes(Utility.Serialize(bez))
				stream.WriteBytes(Utility.Serialize(breite))
				stream.WriteBytes(Utility.Serialize(elprf))
				stream.WriteBytes(Utility.Serialize(bezugklink))
				stream.WriteBytes(Utility.Serialize(masskette))
				stream.WriteBytes(Utility.Serialize(wertkette))
				stream.WriteBytes(Utility.Serialize(klinkriegel))
				stream.WriteBytes(Utility.Serialize(wertFalz))
				stream.WriteBytes(Utility.Serialize(wertPfosten))
				stream.WriteBytes(Utility.Serialize(artnr))
				stream.WriteBytes(Utility.Serialize(Verschnitt))
				stream.WriteBytes(Utility.Serialize(Preis))
				' ToArray is taken inside the Try, before the Finally closes the stream. If any
				' write throws, the exception propagates and no array is returned.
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
