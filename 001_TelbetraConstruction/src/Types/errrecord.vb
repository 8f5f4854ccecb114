Option Explicit On 
Option Compare Binary 
Option Strict On 
Option Infer On 

Imports Telbetra.Construction.Text

Namespace Types
	''' <summary>
	''' Kapselt den Fehlerdatensatz für die Fehlermeldung cs_error2.
	''' </summary>
	Public NotInheritable Class errrecord
		Implements ISimpleCloneable(Of errrecord)
		Implements ITransformable

		''' <summary>
		''' Verwaltet die Satzart.
		''' </summary>
		Private m_satzart As Short

		''' <summary>
		''' Verwaltet den Programmnamen.
		''' </summary>
		Private m_programm As New FixedString(8)

		''' <summary>
		''' Verwaltet den Modulnamen.
		''' </summary>
		Private m_modul As New FixedString(8)

		''' <summary>
		''' Verwaltet die Zeilennummer, wo das Kommando <c>ERROR 13</c> aufgerufen wurde (sofern vorhanden, sonst -1).
		''' </summary>
		Private m_fehlerzeile As Integer

		''' <summary>
		''' Verwaltet die Zeilennummer, wo der Systemfehler aufgetreten ist.
		''' </summary>
		Private m_errorzeile As Integer

		''' <summary>
		''' Verwaltet die AutoCAD-Fehlernummer.
		''' </summary>
		Private m_errornummer As Short

		''' <summary>
		''' Verwaltet den Dateinamen.
		''' </summary>
		Private m_dateiname As New FixedString(12)

		''' <summary>
		''' Verwaltet den Fehlertext.
		''' </summary>
		Private m_fehler As New FixedString(250)

		''' <summary>
		''' Verwaltet die Auftragsnummer.
		''' </summary>
		Private m_atnr As New FixedString(12)

		''' <summary>
		''' Verwaltet die Positionsnummer.
		''' </summary>
		Private m_pos As New FixedString(8)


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
			' Expects bytes from Serialize of errrecord: ten fields in fixed order, with no
			' header.
			Deserialize(transformation)
		End Sub


		''' <summary>
		''' Liest oder schreibt die Satzart.
		''' </summary>
		Public Property satzart As Short
			Get
				Return m_satzart
			End Get
			Set(ByVal value As Short)
				m_satzart = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt den Programmnamen.
		''' </summary>
		Public Property programm As FixedString
			Get
				' Returns the stored object itself; changes made through it change this record.
				Return m_programm
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					' The width passed is the current field's length, 8, not the length of value.
					' The caller's object is not stored, and null is rejected rather than cleared.
					m_programm = New FixedString(CInt(m_programm.Length), value)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt den MODUL.
		''' </summary>
		Public Property modul As FixedString
			Get
				Return m_modul
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					' Same handling as programm; modul also has width 8.
					m_modul = New FixedString(CInt(m_modul.Length), value)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Zeilennummer, wo das Kommando ERROR 13 aufgerufen wurde
		''' (sofern vorhanden, sonst -1).
		''' </summary>
		Public Property fehlerzeile As Integer
			Get
				' Per the field's documentation, -1 stands for no ERROR 13 line. The property
				' itself accepts any Integer.
				Return m_fehlerzeile
			End Get
			Set(ByVal value As Integer)
				m_fehlerzeile = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Zeilennummer, wo der Systemfehler aufgetreten ist.
		''' </summary>
		Public Property errorzeile As Integer
			Get
				Return m_errorzeile
			End Get
			Set(ByVal value As Integer)
				m_errorzeile = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die AutoCAD-Fehlernummer.
		''' </summary>
		Public Property errornummer As Short
			Get
				Return m_errornummer
			End Get
			Set(ByVal value As Short)
				m_errornummer = value
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt den Dateinamen.
		''' </summary>
		Public Property dateiname As FixedString
			Get
				Return m_dateiname
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					' Width 12, kept from the field whatever is assigned.
					m_dateiname = New FixedString(CInt(m_dateiname.Length), value)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt den Fehlertext.
		''' </summary>
		Public Property fehler As FixedString
			Get
				Return m_fehler
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					' Width 250, by far the largest field and most of the record's size.
					m_fehler = New FixedString(CInt(m_fehler.Length), value)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Auftragsnummer (die ganze laufende Auftragsnr.).
		''' </summary>
		Public Property atnr As FixedString
			Get
				Return m_atnr
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					' Width 12, the same as dateiname.
					m_atnr = New FixedString(CInt(m_atnr.Length), value)
				End If
			End Set
		End Property

		''' <summary>
		''' Liest oder schreibt die Positionsnummer.
		''' </summary>
		Public Property pos As FixedString
			Get
				Return m_pos
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					' Width 8, the same as programm and modul.
					m_pos = New FixedString(CInt(m_pos.Length), value)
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
				' The layout is satzart, programm, modul, fehlerzeile, errorzeile, errornummer,
				' dateiname, fehler, atnr, pos. programm and modul share width 8, and dateiname
				' and atnr share width 12. Swapping either pair keeps the size but exchanges the
				' contents without any error.
				Utility.Deserialize(stream, satzart)
				Utility.Deserialize(stream, programm)
				Utility.Deserialize(stream, modul)
				Utility.Deserialize(stream, fehlerzeile)
				Utility.Deserialize(stream, errorzeile)
				Utility.Deserialize(stream, errornummer)
				Utility.Deserialize(stream, dateiname)
				Utility.Deserialize(stream, fehler)
				Utility.Deserialize(stream, atnr)
				Utility.Deserialize(stream, pos)
			Finally
				' Runs even if a read throws, so the stream is always closed.
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Erzeugt eine neue Kopie.
		''' </summary>
		Public Function Clone() As errrecord Implements ISimpleCloneable(Of errrecord).Clone
			' Each text is cloned and the setter builds yet another FixedString, so no text object
			' is shared. The numeric fields are values.
			Return New errrecord() With {
				.satzart = Me.satzart,
				.programm = Me.programm.Clone,
				.modul = Me.modul.Clone(),
				.fehlerzeile = Me.fehlerzeile,
				.errorzeile = Me.errorzeile,
				.errornummer = Me.errornummer,
				.dateiname = Me.dateiname.Clone(),
				.fehler = Me.fehler.Clone(),
				.atnr = Me.atnr.Clone(),
				.pos = Me.pos.Clone()
			}
		End Function


		''' <summary>
		''' Gibt die Größe zurück, die für die Serialisierung benötigt wird.
		''' </summary>
		''' <returns>Die Größe an Bytes, die für die Serialisierung benötigt werden.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Terms follow the order of the reads and writes. Changing any declared FixedString
			' width changes the record size.
			Return Utility.SizeOf(satzart) +
				Utility.SizeOf(programm) +
				Utility.SizeOf(modul) +
				Utility.SizeOf(fehlerzeile) +
				Utility.SizeOf(errorzeile) +
				Utility.SizeOf(errornummer) +
				Utility.SizeOf(dateiname) +
				Utility.SizeOf(fehler) +
				Utility.SizeOf(atnr) +
				Utility.SizeOf(pos)
		End Function

		''' <summary>
		''' Serialisiert die Instanz in ein byte-Array.
		''' </summary>
		''' <returns>Die serialisierten Daten.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is sized from SizeOf before writing, so both must list the same ten
			' fields.
			Dim stream As New Framework.IO.ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(satzart))
				stream.WriteBytes(Utility.Serialize(programm))
				stream.WriteBytes(Utility.Serialize(modul))
				stream.WriteBytes(Utility.Serialize(fehlerzeile))
				stream.WriteBytes(Utility.Serialize(errorzeile))
				stream.WriteBytes(Utility.Serialize(errornummer))
				stream.WriteBytes(Utility.Serialize(dateiname))
				stream.WriteBytes(Utility.Serialize(fehler))
				stream.WriteBytes(Utility.Serialize(atnr))
				stream.WriteBytes(Utility.Serialize(pos))
				' The array is taken before Finally closes the stream. On an exception nothing is
				' returned and the exception propagates.
				result = stream.ToArray
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function
	End Class
End Namespace
