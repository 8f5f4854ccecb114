Option Explicit On
Option Compare Binary
Option Strict On
Option Infer On

Imports Telbetra.Construction.Text

Namespace Types
	''' <summary>
	''' Kapselt eine Einstellungszeile.
	''' </summary>
	Public NotInheritable Class einstellung
		Implements ISimpleCloneable(Of einstellung)
		Implements ITransformable

		''' <summary>
		''' Verwaltet die Zeile.
		''' </summary>
		Private m_zeile As New FixedString(80)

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
			' Expects bytes from Serialize of einstellung: the single text and nothing else.
			Deserialize(transformation)
		End Sub

		''' <summary>
		''' Liest oder schreibt die Zeile.
		''' </summary>
		Public Property zeile As FixedString
			Get
				' Returns the stored object itself; changes made through it change this line.
				Return m_zeile
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					' A new FixedString with the field's length of 80 is built from value, so the
					' caller's object is not stored. Null is rejected rather than cleared.
					m_zeile = New FixedString(m_zeile.Length, value)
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
				' The whole layout is this one 80-wide text, so SizeOf equals the size of that
				' text alone.
				Utility.Deserialize(stream, zeile)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As einstellung Implements ISimpleCloneable(Of einstellung).Clone
			' The line is cloned and the setter copies it again, so no text object is shared.
			Return New einstellung() With {
				.zeile = Me.zeile.Clone()
			}
		End Function

		''' <summary>
		''' Gibt die Größe zurück, die für die Serialisierung benötigt wird.
		''' </summary>
		''' <returns>Die Größe an Bytes, die für die Serialisierung benötigt werden.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return Utility.SizeOf(zeile)
		End Function

		''' <summary>
		''' Serialisiert die Instanz in ein byte-Array.
		''' </summary>
		''' <returns>Die serialisierten Daten.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim stream As New Framework.IO.ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(zeile))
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
