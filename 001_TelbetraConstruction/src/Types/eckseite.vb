Option Explicit On
Option Compare Binary
Option Strict On
Option Infer On

Namespace Types
	''' <summary>
	''' Kapselt eine Seite eines Eckverbindungssatzes.
	''' </summary>
	Public NotInheritable Class eckseite
		Implements ISimpleCloneable(Of eckseite)
		Implements ITransformable

		''' <summary>
		''' Verwaltet die Konstruktionsart, zutreffende eckverbindung und zutreffende Seite .
		''' </summary>
		Private m_kenn As Char

		''' <summary>
		''' Verwaltet die laufende Eckverbindungsnummer.
		''' </summary>
		Private m_nr As Short

		''' <summary>
		''' Verwaltet die Varianten Bezeichnung.
		''' </summary>
		Private m_vb As Char

		''' <summary>
		''' Verwaltet die Zwischenbezeichnung
		''' </summary>
		Private m_zwischen As Char

		''' <summary>
		''' Verwaltet den Sitzversatz bzw. die Sitz Konstruktion.
		''' </summary>
		Private m_sitz As Char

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
			' Expects bytes produced by Serialize of eckseite; the five fields are read by
			' position.
			Deserialize(transformation)
		End Sub

		''' <summary>
		''' Liest oder schreibt die Konstruktionsart, zutreffende eckverbindung und zutreffende Seite .
		''' </summary>
		Public Property kenn As Char
			Get
				Return m_kenn
			End Get
			Set(ByVal value As Char)
				m_kenn = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die laufende Eckverbindungsnummer.
		''' </summary>
		Public Property nr As Short
			Get
				Return m_nr
			End Get
			Set(ByVal value As Short)
				m_nr = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Varianten Bezeichnung.
		''' </summary>
		Public Property vb As Char
			Get
				Return m_vb
			End Get
			Set(ByVal value As Char)
				m_vb = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Zwischenbezeichnung
		''' </summary>
		Public Property zwischen As Char
			Get
				Return m_zwischen
			End Get
			Set(ByVal value As Char)
				m_zwischen = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt den Sitzversatz bzw. die Sitz Konstruktion.
		''' </summary>
		Public Property sitz As Char
			Get
				Return m_sitz
			End Get
			Set(ByVal value As Char)
				m_sitz = value
			End Set
		End Property

		''' <summary>
		''' Liest die aktuelle Version für die Serialisierung.
		''' </summary>
		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				' Serialize writes no version into the bytes; this value is only reported through
				' ITransformable.
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' Deserialisiert eine Instanz aus einem byte-Array.
		''' </summary>
		''' <param name="transformation">Enthält die selben Daten, die bei <see cref="Serialize()"/> serialisiert wurden.</param>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			' The layout is kenn, nr, vb, zwischen, sitz: one Short among four Char values.
			' Reordering these reads, the writes in Serialize or the terms in SizeOf breaks every
			' stored record. That includes the nine sides nested in each ecksatz.
			Dim stream As New Framework.IO.ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, kenn)
				Utility.Deserialize(stream, nr)
				Utility.Deserialize(stream, vb)
				Utility.Deserialize(stream, zwischen)
				Utility.Deserialize(stream, sitz)
			Finally
				' Runs even if a read throws, so the stream is always closed.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As eckseite Implements ISimpleCloneable(Of eckseite).Clone
			' Char and Short are value types, so the copy is independent of this instance.
			Return New eckseite() With {
				.kenn = Me.kenn,
				.nr = Me.nr,
				.vb = Me.vb,
				.zwischen = Me.zwischen,
				.sitz = Me.sitz
			}
		End Function

		''' <summary>
		''' Gibt die Größe zurück, die für die Serialisierung benötigt wird.
		''' </summary>
		''' <returns>Die Größe an Bytes, die für die Serialisierung benötigt werden.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Terms follow the same order as the writes. ecksatz adds nine of these sizes to its
			' own SizeOf, so a change here changes that record too.
			Return Utility.SizeOf(kenn) +
			 Utility.SizeOf(nr) +
			 Utility.SizeOf(vb) +
			 Utility.SizeOf(zwischen) +
			 Utility.SizeOf(sitz)
		End Function

		''' <summary>
		''' Serialisiert die Instanz in ein byte-Array.
		''' </summary>
		''' <returns>Die serialisierten Daten.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is sized from SizeOf before writing, so both must list the same fields.
			Dim stream As New Framework.IO.ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(kenn))
				stream.WriteBytes(Utility.Serialize(nr))
				stream.WriteBytes(Utility.Serialize(vb))
				stream.WriteBytes(Utility.Serialize(zwischen))
				stream.WriteBytes(Utility.Serialize(sitz))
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
