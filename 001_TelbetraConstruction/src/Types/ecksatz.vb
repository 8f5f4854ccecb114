Option Explicit On
Option Compare Binary
Option Strict On
Option Infer On

Namespace Types
	''' <summary>
	''' Kapselt einen Eckverbindungssatz.
	''' </summary>
	Public NotInheritable Class ecksatz
		Implements ISimpleCloneable(Of ecksatz)
		Implements ITransformable

		''' <summary>
		''' Verwaltet die X-Achse.
		''' </summary>
		Private m_ax As Short

		''' <summary>
		''' Verwaltet die Y-Achse.
		''' </summary>
		Private m_ay As Short

		''' <summary>
		''' Verwaltet die Kennbuchstaben.
		''' </summary>
		Private m_anz As Short

		''' <summary>
		''' Verwaltet die Zutreffende Seiten.
		''' </summary>
		Private m_zutr(8) As eckseite

		''' <summary>
		''' Enthält die aktuelle Version für die Serialisierung.
		''' </summary>
		Private Const s_Version As Integer = 1

		''' <summary>
		''' Erzeugt eine Instanz.
		''' </summary>
		Public Sub New()
			' Fills the nine slots of zutr, declared with upper bound 8, through
			' Utility.Initialize. The byte-array constructor skips this and calls only
			' Deserialize.
			Utility.Initialize(Of eckseite)(zutr)
		End Sub

		''' <summary>
		''' Erzeugt eine Instanz.
		''' </summary>
		''' <param name="transformation">Enthält die selben Daten, die bei <see cref="Serialize()"/> serialisiert wurden.</param>
		Public Sub New(ByVal transformation() As Byte)
			Deserialize(transformation)
		End Sub

		''' <summary>
		''' Liest oder schreibt die X-Achse.
		''' </summary>
		Public Property ax As Short
			Get
				Return m_ax
			End Get
			Set(ByVal value As Short)
				m_ax = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Y-Achse.
		''' </summary>
		Public Property ay As Short
			Get
				Return m_ay
			End Get
			Set(ByVal value As Short)
				m_ay = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Kennbuchstaben.
		''' </summary>
		Public Property anz As Short
			Get
				Return m_anz
			End Get
			Set(ByVal value As Short)
				m_anz = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Zutreffende Seiten.
		''' </summary>
		Public Property zutr As eckseite()
			Get
				' Returns the internal array itself, so changing an element through it changes
				' this instance.
				Return m_zutr
			End Get
			Set(ByVal value As eckseite())
				' The setter keeps the existing array and copies into it, so the length stays
				' nine. Null throws ArgumentNullException and any other length throws
				' ArgumentOutOfRangeException. Array.Copy copies the eckseite references, so the
				' sides are shared with the caller's array rather than duplicated.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				ElseIf (m_zutr.Length <> value.Length) Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(value, m_zutr, value.Length)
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
				Utility.Deserialize(stream, ax)
				Utility.Deserialize(stream, ay)
				Utility.Deserialize(stream, anz)
				' The cast passes the same array by array covariance, so whatever the call stores
				' lands in zutr. Storing an object that is not an eckseite would throw
				' ArrayTypeMismatchException.
				Utility.Deserialize(stream, CType(zutr, ITransformable()))
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As ecksatz Implements ISimpleCloneable(Of ecksatz).Clone
			Dim result As New ecksatz()

			result.ax = Me.ax
			result.ay = Me.ay
			result.anz = Me.anz
			' result.zutr already holds its own nine-element array from the constructor;
			' Utility.Clone fills that array from this one.
			Utility.Clone(Of eckseite)(zutr, result.zutr)

			Return result
		End Function

		''' <summary>
		''' Gibt die Größe zurück, die für die Serialisierung benötigt wird.
		''' </summary>
		''' <returns>Die Größe an Bytes, die für die Serialisierung benötigt werden.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Terms follow the order of Serialize and Deserialize: ax, ay, anz, then the nine
			' sides.
			Return Utility.SizeOf(ax) +
			 Utility.SizeOf(ay) +
			 Utility.SizeOf(anz) +
			 Utility.SizeOf(CType(zutr, ITransformable()))
		End Function

		''' <summary>
		''' Serialisiert die Instanz in ein byte-Array.
		''' </summary>
		''' <returns>Die serialisierten Daten.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim stream As New Framework.IO.ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(ax))
				stream.WriteBytes(Utility.Serialize(ay))
				stream.WriteBytes(Utility.Serialize(anz))
				stream.WriteBytes(Utility.Serialize(CType(zutr, ITransformable())))
				result = stream.ToArray
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function
	End Class
End Namespace
