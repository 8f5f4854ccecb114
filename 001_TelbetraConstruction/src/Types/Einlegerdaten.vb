Option Explicit On
Option Compare Binary
Option Strict On
Option Infer On

Namespace Types
	''' <summary>
	''' Kapselt die Einlegerdaten.
	''' </summary>
	Public NotInheritable Class Einlegerdaten
		Implements ISimpleCloneable(Of Einlegerdaten)
		Implements ITransformable

		''' <summary>
		''' Verwaltet das Gehrungsmass
		''' </summary>
		Private m_ePx(2) As Single    ' Aus Eckverbindung

		''' <summary>
		''' Verwaltet das Gehrungsmass
		''' </summary>
		Private m_ePy(2) As Single    ' Aus Eckverbindung

		''' <summary>
		''' Verwaltet die Einlegerverbindungsnummern
		''' </summary>
		Private m_iVerbSnr(2) As Short

		''' <summary>
		''' Verwaltet das Gehrungsflag
		''' </summary>
		Private m_bGehrung As Boolean

		''' <summary>
		''' Enthält die aktuelle Version für die Serialisierung.
		''' </summary>
		Private Const s_Version As Integer = 1

		''' <summary>
		''' Erzeugt eine Instanz.
		''' </summary>
		Public Sub New()
			' ePx, ePy and iVerbSnr are declared with upper bound 2, so each holds three entries.
			' The setters accept only arrays of exactly that length.
			Utility.Initialize(ePx, 0.0!)
			Utility.Initialize(ePy, 0.0!)
			Utility.Initialize(iVerbSnr, CShort(0))
		End Sub

		''' <summary>
		''' Erzeugt eine Instanz.
		''' </summary>
		''' <param name="transformation">Enthält die selben Daten, die bei <see cref="Serialize()"/> serialisiert wurden.</param>
		Public Sub New(ByVal transformation() As Byte)
			' Expects bytes from Serialize of Einlegerdaten; the arrays are not initialized first
			' on this path.
			Deserialize(transformation)
		End Sub

		''' <summary>
		''' Liest oder schreibt Gehrungsmass
		''' </summary>
		Public Property ePx As Single()
			Get
				' Returns the internal array; writing an element through it changes this instance.
				Return m_ePx
			End Get
			Set(ByVal value As Single())
				' Copies into the existing array instead of replacing it, so the length stays
				' three. Null throws ArgumentNullException and any other length throws
				' ArgumentOutOfRangeException.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				ElseIf (m_ePx.Length <> value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(value, m_ePx, value.Length)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt Gehrungsmass
		''' </summary>
		Public Property ePy As Single()
			Get
				Return m_ePy
			End Get
			Set(ByVal value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				ElseIf (m_ePy.Length <> value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(value, m_ePy, value.Length)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Einlegerverbindungsnummern
		''' </summary>
		Public Property iVerbSnr As Short()
			Get
				Return m_iVerbSnr
			End Get
			Set(ByVal value As Short())
				' Same rule for the connection numbers: exactly three Short values.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				ElseIf (m_iVerbSnr.Length <> value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(value, m_iVerbSnr, value.Length)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt das Gehrungsflag
		''' </summary>
		Public Property bGehrung As Boolean
			Get
				Return m_bGehrung
			End Get
			Set(ByVal value As Boolean)
				m_bGehrung = value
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
				' The layout is ePx, ePy, iVerbSnr, bGehrung. ePx and ePy are both three Singles,
				' so swapping them keeps the size but silently exchanges the values.
				Utility.Deserialize(Of Single)(stream, ePx)
				Utility.Deserialize(Of Single)(stream, ePy)
				Utility.Deserialize(Of Short)(stream, iVerbSnr)
				Utility.Deserialize(stream, bGehrung)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As Einlegerdaten Implements ISimpleCloneable(Of Einlegerdaten).Clone
			' The new instance already has its own three-element arrays. Copying Single and Short
			' values gives a result that shares nothing with this one.
			Dim result As New Einlegerdaten()
			Array.Copy(ePx, result.ePx, ePx.Length)
			Array.Copy(ePy, result.ePy, ePy.Length)
			Array.Copy(iVerbSnr, result.iVerbSnr, iVerbSnr.Length)
			result.bGehrung = Me.bGehrung
			Return result
		End Function

		''' <summary>
		''' Gibt die Größe zurück, die für die Serialisierung benötigt wird.
		''' </summary>
		''' <returns>Die Größe an Bytes, die für die Serialisierung benötigt werden.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Terms follow the same order as the reads and writes.
			Return Utility.SizeOf(ePx) +
				Utility.SizeOf(ePy) +
				Utility.SizeOf(iVerbSnr) +
				Utility.SizeOf(bGehrung)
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
				stream.WriteBytes(Utility.Serialize(ePx))
				stream.WriteBytes(Utility.Serialize(ePy))
				stream.WriteBytes(Utility.Serialize(iVerbSnr))
				stream.WriteBytes(Utility.Serialize(bGehrung))
				result = stream.ToArray
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function
	End Class
End Namespace
