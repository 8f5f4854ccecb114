Option Explicit On
Option Compare Binary
Option Strict On
Option Infer On

Namespace Types
	''' <summary>
	''' Kapselt einen Eckpunkt.
	''' </summary>
	Public NotInheritable Class eckpunkt
		Implements ISimpleCloneable(Of eckpunkt)
		Implements ITransformable

		''' <summary>
		''' Verwaltet die X-Achse.
		''' </summary>
		Private m_ax As Single

		''' <summary>
		''' Verwaltet die Y-Achse.
		''' </summary>
		Private m_ay As Single

		''' <summary>
		''' Verwaltet das Flag zum nächsten Eckpunkt.
		''' </summary>
		Private m_nach As Short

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
			' Expects bytes produced by Serialize of this class; the fields are read by position,
			' with no header or field names.
			Deserialize(transformation)
		End Sub

		''' <summary>
		''' Liest oder schreibt die X-Achse.
		''' </summary>
		Public Property ax As Single
			Get
				Return m_ax
			End Get
			Set(ByVal value As Single)
				m_ax = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Y-Achse.
		''' </summary>
		Public Property ay As Single
			Get
				Return m_ay
			End Get
			Set(ByVal value As Single)
				m_ay = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt das Flag zum nächsten Eckpunkt.
		''' </summary>
		Public Property nach As Short
			Get
				Return m_nach
			End Get
			Set(ByVal value As Short)
				m_nach = value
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
			Dim stream As New Framework.IO.ArchiveStream(transformation)
			Try
				' The read order here, the write order in Serialize and the terms in SizeOf must
				' stay identical: ax, ay, nach. The layout has no markers, so a swap would
				' misplace values.
				Utility.Deserialize(stream, ax)
				Utility.Deserialize(stream, ay)
				Utility.Deserialize(stream, nach)
			Finally
				' Runs even if a read throws, so the stream is closed on failure as well as on
				' success.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As eckpunkt Implements ISimpleCloneable(Of eckpunkt).Clone
			' All three fields are value types, so the copy shares nothing with this instance.
			Return New eckpunkt() With {
				.ax = Me.ax,
				.ay = Me.ay,
				.nach = Me.nach
			}
		End Function

		''' <summary>
		''' Gibt die Größe zurück, die für die Serialisierung benötigt wird.
		''' </summary>
		''' <returns>Die Größe an Bytes, die für die Serialisierung benötigt werden.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return Utility.SizeOf(ax) +
			 Utility.SizeOf(ay) +
			 Utility.SizeOf(nach)
		End Function

		''' <summary>
		''' Serialisiert die Instanz in ein byte-Array.
		''' </summary>
		''' <returns>Die serialisierten Daten.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is sized up front from SizeOf, so a field added to Serialize must also be
			' added there.
			Dim stream As New Framework.IO.ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(ax))
				stream.WriteBytes(Utility.Serialize(ay))
				stream.WriteBytes(Utility.Serialize(nach))
				' The array is taken inside Try, before Finally closes the stream; on an exception
				' nothing is returned and the exception propagates.
				result = stream.ToArray
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function
	End Class
End Namespace
