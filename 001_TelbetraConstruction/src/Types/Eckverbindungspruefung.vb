Option Explicit On
Option Compare Binary
Option Strict On
Option Infer On

Imports Telbetra.Construction.Text

Namespace Types
	''' <summary>
	''' Kapselt die Daten einer Eckverbindungsprüfung.
	''' </summary>
	Public NotInheritable Class Eckverbindungspruefung
		Implements ISimpleCloneable(Of Eckverbindungspruefung)
		Implements ITransformable

		''' <summary>
		''' Verwaltet die Eckverbindungsbeschreibung
		''' </summary>
		Private m_sKbez As New FixedString(11)

		''' <summary>
		''' Verwaltet den maximal Zapfen
		''' </summary>
		Private m_eMaxZapfen As Single

		''' <summary>
		''' Verwaltet den Maximal schlitz
		''' </summary>
		Private m_eMaxSchlitz As Single

		''' <summary>
		''' Verwaltet den eWinkel
		''' </summary>
		Private m_eWinkel As Single

		''' <summary>
		''' Verwaltet die Eckverbindungsbeschreibung
		''' </summary>
		Private m_sKbezNeu As New FixedString(11)

		''' <summary>
		''' Enthält die aktuelle Version für die Serialisierung.
		''' </summary>
		Private Const s_Version As Integer = 1

		''' <summary>
		''' Erzeugt eine Instanz.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Erzeugt eine Instanz.
		''' </summary>
		''' <param name="transformation">Enthält die selben Daten, die bei <see cref="Serialize()"/> serialisiert wurden.</param>
		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		''' <summary>
		''' Liest oder schreibt die Eckverbindungsbeschreibung 
		''' </summary>
		Public Property sKbez As FixedString
			Get
				' Returns the stored object itself; changes made through it are changes to this
				' record.
				Return m_sKbez
			End Get
			Set(ByVal value As FixedString)
				' Null is rejected rather than cleared. The caller's object is not stored; a new
				' FixedString is built with the current field's length, 11. Later changes to the
				' caller's object therefore do not reach this record.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_sKbez = New FixedString(m_sKbez.Length, value)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt den maximal Zapfen
		''' </summary>
		Public Property eMaxZapfen As Single
			Get
				Return m_eMaxZapfen
			End Get
			Set(ByVal value As Single)
				m_eMaxZapfen = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt den maximal Schlitz
		''' </summary>
		Public Property eMaxSchlitz As Single
			Get
				Return m_eMaxSchlitz
			End Get
			Set(ByVal value As Single)
				m_eMaxSchlitz = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt den eWinkel
		''' </summary>
		Public Property eWinkel As Single
			Get
				Return m_eWinkel
			End Get
			Set(ByVal value As Single)
				m_eWinkel = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Eckverbindungsbeschreibung 
		''' </summary>
		Public Property sKbezNeu As FixedString
			Get
				' Returns the stored object itself, as with sKbez.
				Return m_sKbezNeu
			End Get
			Set(ByVal value As FixedString)
				' Same handling as sKbez; this text also has width 11 and is serialized last.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_sKbezNeu = New FixedString(m_sKbezNeu.Length, value)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest die aktuelle Version für die Serialisierung.
		''' </summary>
		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' Deserialisiert eine Instanz aus einem byte-Array.
		''' </summary>
		''' <param name="transformation">Enthält die selben Daten, die bei <see cref="Serialize()"/> serialisiert wurden.</param>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim stream As New Framework.IO.ArchiveStream(transformation)
			Try
				' The layout is sKbez, eMaxZapfen, eMaxSchlitz, eWinkel, sKbezNeu. Both texts have
				' width 11, so swapping them keeps the size but silently exchanges their contents.
				' The three Singles can be swapped just as silently.
				Utility.Deserialize(stream, sKbez)
				Utility.Deserialize(stream, eMaxZapfen)
				Utility.Deserialize(stream, eMaxSchlitz)
				Utility.Deserialize(stream, eWinkel)
				Utility.Deserialize(stream, sKbezNeu)
			Finally
				' Runs even if a read throws, so the stream is always closed.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As Eckverbindungspruefung Implements ISimpleCloneable(Of Eckverbindungspruefung).Clone
			' Each text is cloned and the setter then builds another FixedString, so the copy
			' never shares a text object with this instance.
			Return New Eckverbindungspruefung() With {
				.sKbez = Me.sKbez.Clone(),
				.eMaxZapfen = Me.eMaxZapfen,
				.eMaxSchlitz = Me.eMaxSchlitz,
				.eWinkel = Me.eWinkel,
				.sKbezNeu = Me.sKbezNeu.Clone()
			}
		End Function

		''' <summary>
		''' Gibt die Größe zurück, die für die Serialisierung benötigt wird.
		''' </summary>
		''' <returns>Die Größe an Bytes, die für die Serialisierung benötigt werden.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Terms must follow the order of Serialize and Deserialize. The two texts contribute
			' according to their fixed width of 11.
			Return Utility.SizeOf(sKbez) +
				Utility.SizeOf(eMaxZapfen) +
				Utility.SizeOf(eMaxSchlitz) +
				Utility.SizeOf(eWinkel) +
				Utility.SizeOf(sKbezNeu)
		End Function

		''' <summary>
		''' Serialisiert die Instanz in ein byte-Array.
		''' </summary>
		''' <returns>Die serialisierten Daten.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is sized from SizeOf before writing.
			Dim stream As New Framework.IO.ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(sKbez))
				stream.WriteBytes(Utility.Serialize(eMaxZapfen))
				stream.WriteBytes(Utility.Serialize(eMaxSchlitz))
				stream.WriteBytes(Utility.Serialize(eWinkel))
				stream.WriteBytes(Utility.Serialize(sKbezNeu))
				' The array is taken before Finally closes the stream.
				result = stream.ToArray
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function
	End Class
End Namespace
