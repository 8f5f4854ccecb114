Option Strict Off
Option Explicit On 

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Namespace Types

	''' <summary>
	''' Diese Klasse fasst alle Eigenschaften eines Types Tkopplungteil zusammen. Eine 
	''' Hauptverwendung finden die Kopplungten bei den Aufbauberechnungen in den 
	''' Fertigungsmodulen.<br/>
	''' Ein Objekt vom diesem Typ enthält alle grundlegenden Informationen, die notwendig
	''' sind, um eine AMP-Auftragsbeschreibung davon abzuleiten.
	''' </summary>
	Public NotInheritable Class Tkopplungteil
		Implements ISimpleCloneable(Of Tkopplungteil)

		''' <summary>
		''' Interner Name für die Eigenschaft iChange.
		''' </summary>
		Private m_iChange As Short

		''' <summary>
		''' Interner Name für die Eigenschaft lfdnr.
		''' </summary>
		Private m_lfdnr As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iPnr.
		''' </summary>
		Private m_iPnr As Short

		''' <summary>
		''' Interner Name für die Eigenschaft breite.
		''' </summary>
		Private m_breite As Single

		''' <summary>
		''' Interner Name für die Eigenschaft eDicke.
		''' </summary>
		Private m_eDicke As Single

		''' <summary>
		''' Interner Name für die Eigenschaft eSoAlu.
		''' </summary>
		Private m_eSoAlu As Single

		''' <summary>
		''' Interner Name für die Eigenschaft eAnsBreite.
		''' </summary>
		Private m_eAnsBreite As Single

		''' <summary>
		''' Interner Name für die Eigenschaft eKoppl.
		''' </summary>
		Private m_eKoppl As Single

		''' <summary>
		''' Interner Name für die Eigenschaft ekoppr.
		''' </summary>
		Private m_ekoppr As Single

		''' <summary>
		''' Interner Name für die Eigenschaft tNorm.
		''' </summary>
		Private m_tNorm As New echtkoord

		''' <summary>
		''' Interner Name für die Eigenschaft stdptr.
		''' </summary>
		Private m_stdptr As Short

		''' <summary>
		''' Interner Name für die Eigenschaft eckptr.
		''' </summary>
		Private m_eckptr As New FixedStringCollection(2, 1)

		''' <summary>
		''' Interner Name für die Eigenschaft kptr.
		''' </summary>
		Private m_kptr As Short

		''' <summary>
		''' Interner Name für die Eigenschaft tptr.
		''' </summary>
		Private m_tptr As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iLieferArt.
		''' </summary>
		Private m_iLieferArt As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iPtrZP.
		''' </summary>
		Private m_iPtrZP As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iPtrEA.
		''' </summary>
		Private m_iPtrEA As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iPtrDV.
		''' </summary>
		Private m_iPtrDV As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iAnzEABG.
		''' </summary>
		Private m_iAnzEABG As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iPtrEABG.
		''' </summary>
		Private m_iPtrEABG As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iAnzDVBG.
		''' </summary>
		Private m_iAnzDVBG As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iPtrDVBG.
		''' </summary>
		Private m_iPtrDVBG As Short

		''' <summary>
		''' Interner Name für die Eigenschaft iPtrZugabe.
		''' </summary>
		Private m_iPtrZugabe(1) As Short

		''' <summary>
		''' Interner Name für die Eigenschaft eZugabe.
		''' </summary>
		Private m_eZugabe(1) As Single

		''' <summary>
		''' Both Zugabe arrays are created with length 2 (indexes 0 and 1) at declaration. The
		''' constructor only initializes their contents, and the setters and Clone rely on those
		''' arrays existing with that length.
		''' </summary>
		Public Sub New()
			' nicht veränderte Arrays besser neu initialisieren, als neu bilden.
			Utility.Initialize(iPtrZugabe, CShort(0))
			Utility.Initialize(eZugabe, 0.0!)
		End Sub


		Public Property iChange() As Short
			Get
				Return m_iChange
			End Get
			Set(ByVal value As Short)
				m_iChange = value
			End Set
		End Property


		Public Property lfdnr() As Short
			Get
				Return m_lfdnr
			End Get
			Set(ByVal value As Short)
				m_lfdnr = value
			End Set
		End Property


		Public Property iPnr() As Short
			Get
				Return m_iPnr
			End Get
			Set(ByVal value As Short)
				m_iPnr = value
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


		Public Property eDicke() As Single
			Get
				Return m_eDicke
			End Get
			Set(ByVal value As Single)
				m_eDicke = value
			End Set
		End Property


		Public Property eSoAlu() As Single
			Get
				Return m_eSoAlu
			End Get
			Set(ByVal value As Single)
				m_eSoAlu = value
			End Set
		End Property


		Public Property eAnsBreite() As Single
			Get
				Return m_eAnsBreite
			End Get
			Set(ByVal value As Single)
				m_eAnsBreite = value
			End Set
		End Property


		Public Property eKoppl() As Single
			Get
				Return m_eKoppl
			End Get
			Set(ByVal value As Single)
				m_eKoppl = value
			End Set
		End Property


		Public Property ekoppr() As Single
			Get
				Return m_ekoppr
			End Get
			Set(ByVal value As Single)
				m_ekoppr = value
			End Set
		End Property


		''' <summary>
		''' tNorm starts as a new echtkoord, and the setter refuses Nothing, so the property is
		''' never Nothing. Clone calls tNorm.Clone() without a check.
		''' </summary>
		Public Property tNorm() As echtkoord
			Get
				Return m_tNorm
			End Get
			Set(ByVal Value As echtkoord)
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_tNorm = Value
				End If
			End Set
		End Property


		Public Property stdptr() As Short
			Get
				Return m_stdptr
			End Get
			Set(ByVal value As Short)
				m_stdptr = value
			End Set
		End Property


		''' <summary>
		''' eckptr starts as a new collection, and the setter refuses Nothing, so Clone can call
		''' eckptr.Clone() without a check.
		''' </summary>
		Public Property eckptr() As FixedStringCollection
			Get
				Return m_eckptr
			End Get
			Set(ByVal Value As FixedStringCollection)
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_eckptr = Value
				End If
			End Set
		End Property


		Public Property kptr() As Short
			Get
				Return m_kptr
			End Get
			Set(ByVal value As Short)
				m_kptr = value
			End Set
		End Property


		Public Property tptr() As Short
			Get
				Return m_tptr
			End Get
			Set(ByVal value As Short)
				m_tptr = value
			End Set
		End Property


		Public Property iLieferArt() As Short
			Get
				Return m_iLieferArt
			End Get
			Set(ByVal value As Short)
				m_iLieferArt = value
			End Set
		End Property


		Public Property iPtrZP() As Short
			Get
				Return m_iPtrZP
			End Get
			Set(ByVal value As Short)
				m_iPtrZP = value
			End Set
		End Property


		Public Property iPtrEA() As Short
			Get
				Return m_iPtrEA
			End Get
			Set(ByVal value As Short)
				m_iPtrEA = value
			End Set
		End Property


		Public Property iPtrDV() As Short
			Get
				Return m_iPtrDV
			End Get
			Set(ByVal value As Short)
				m_iPtrDV = value
			End Set
		End Property


		Public Property iAnzEABG() As Short
			Get
				Return m_iAnzEABG
			End Get
			Set(ByVal value As Short)
				m_iAnzEABG = value
			End Set
		End Property


		Public Property iPtrEABG() As Short
			Get
				Return m_iPtrEABG
			End Get
			Set(ByVal value As Short)
				m_iPtrEABG = value
			End Set
		End Property


		Public Property iAnzDVBG() As Short
			Get
				Return m_iAnzDVBG
			End Get
			Set(ByVal value As Short)
				m_iAnzDVBG = value
			End Set
		End Property


		Public Property iPtrDVBG() As Short
			Get
				Return m_iPtrDVBG
			End Get
			Set(ByVal value As Short)
				m_iPtrDVBG = value
			End Set
		End Property


		''' <summary>
		''' The getter returns the internal array itself, so writing to its elements changes this
		''' object directly.
		''' </summary>
		Public Property iPtrZugabe() As Short()
			Get
				Return m_iPtrZugabe
			End Get
			Set(ByVal Value() As Short)
				' The setter copies element by element into the existing array instead of
				' replacing it. The length therefore stays 2, and references handed out earlier
				' keep seeing the current values. A value of any other length is rejected with
				' ArgumentOutOfRangeException.
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				ElseIf m_iPtrZugabe.Length <> Value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(Value, m_iPtrZugabe, Value.Length)
				End If
			End Set
		End Property


		''' <summary>
		''' The same rules apply as for iPtrZugabe: the internal array is returned, the length is
		''' fixed at 2, and the contents are copied on set.
		''' </summary>
		Public Property eZugabe() As Single()
			Get
				Return m_eZugabe
			End Get
			Set(ByVal Value() As Single)
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				ElseIf m_eZugabe.Length <> Value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				Else
					Array.Copy(Value, m_eZugabe, Value.Length)
				End If
			End Set
		End Property


		''' <summary>
		''' Veranlaßt das Objekt zum Klonen.
		''' </summary>
		''' <returns>Instanz des Typs Tkopplungteil</returns>
		Function Clone() As Tkopplungteil Implements ISimpleCloneable(Of Tkopplungteil).Clone
			Dim result As New Tkopplungteil
			With result
				.iChange = iChange
				.lfdnr = lfdnr
				.iPnr = iPnr
				.breite = breite
				.eDicke = eDicke
				.eSoAlu = eSoAlu
				.eAnsBreite = eAnsBreite
				.eKoppl = eKoppl
				.ekoppr = ekoppr
				' Assigning tNorm directly would leave both objects sharing one instance, so Clone
				' is called instead.
				.tNorm = tNorm.Clone()
				.stdptr = stdptr
				' eckptr is cloned for the same reason as tNorm, rather than sharing the
				' reference.
				.eckptr = eckptr.Clone()
				.kptr = kptr
				.tptr = tptr
				.iLieferArt = iLieferArt
				.iPtrZP = iPtrZP
				.iPtrEA = iPtrEA
				.iPtrDV = iPtrDV
				.iAnzEABG = iAnzEABG
				.iPtrEABG = iPtrEABG
				.iAnzDVBG = iAnzDVBG
				.iPtrDVBG = iPtrDVBG
				' The new object already owns its own length-2 arrays from its constructor.
				' Copying into them keeps the clone from sharing arrays with this object.
				Array.Copy(Me.iPtrZugabe, .iPtrZugabe, Me.iPtrZugabe.Length)
				Array.Copy(Me.eZugabe, .eZugabe, Me.eZugabe.Length)
			End With

			Return result
		End Function

	End Class

	''' <summary>
	''' Diese Klasse dient der Aufnahme der Informationen zu den in einem Element (Rahmen-
	''' fläche, Türfläche) vorkommenden Kopplungen.
	''' </summary>
	Public NotInheritable Class Tkopplungueberblick
		Implements ISimpleCloneable(Of Tkopplungueberblick), ITransformable

		' Aktuelle Version der Entität.
		Const s_Version As Integer = 1

		''' <summary>
		''' Default-Konstruktor der Klasse.
		''' </summary>
		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' Konstruktor der Klasse.
		''' </summary>
		Public Sub New(ByVal transformation() As Byte)
			MyBase.New()

			' This builds the object straight from bytes produced by Serialize. Any read failure
			' propagates out of the constructor.
			Deserialize(transformation)
		End Sub

		' Interner Name für die Eigenschaft 'pnr'.
		Dim m_pnr As Short
		''' <summary>
		''' Profilnummer
		''' </summary>
		Public Property pnr() As Short
			Get
				Return m_pnr
			End Get
			Set(ByVal Value As Short)
				m_pnr = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'sptr'.
		Dim m_sptr As Short
		''' <summary>
		''' Index in die Stangenliste (global)
		''' </summary>
		Public Property sptr() As Short
			Get
				Return m_sptr
			End Get
			Set(ByVal Value As Short)
				m_sptr = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'breite'.
		Dim m_breite As Single
		''' <summary>
		''' Kopplungsbreite
		''' </summary>
		Public Property breite() As Single
			Get
				Return m_breite
			End Get
			Set(ByVal Value As Single)
				m_breite = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'dmml'.
		Dim m_dmml As Single
		''' <summary>
		''' Kopplungsmaß links
		''' </summary>
		Public Property dmml() As Single
			Get
				Return m_dmml
			End Get
			Set(ByVal Value As Single)
				m_dmml = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'dmmr'.
		Dim m_dmmr As Single
		''' <summary>
		''' Kopplungsmaß rechts 
		''' </summary>
		Public Property dmmr() As Single
			Get
				Return m_dmmr
			End Get
			Set(ByVal Value As Single)
				m_dmmr = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'tptr'.
		Dim m_tptr As Short
		''' <summary>
		''' Index in die Liste der Kopplungen 
		''' </summary>
		Public Property tptr() As Short
			Get
				Return m_tptr
			End Get
			Set(ByVal Value As Short)
				m_tptr = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'anzt'.
		Dim m_anzt As Short
		Public Property anzt() As Short
			Get
				Return m_anzt
			End Get
			Set(ByVal Value As Short)
				m_anzt = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'fptr'.
		Dim m_fptr As Short
		''' <summary>
		''' Erster Index in die Kopplungsfaktor-Liste 
		''' </summary>
		Public Property fptr() As Short
			Get
				Return m_fptr
			End Get
			Set(ByVal Value As Short)
				m_fptr = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'anzf'.
		Dim m_anzf As Short
		Public Property anzf() As Short
			Get
				Return m_anzf
			End Get
			Set(ByVal Value As Short)
				m_anzf = Value
			End Set
		End Property


#Region " ITransformable Interface "

		''' <summary>
		''' Die aktuelle Version der Entität.
		''' </summary>
		''' <value>Versionsnummer der Klasse.</value>
		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property


		''' <summary>
		''' Deserialisiert die Entität.
		''' </summary>
		''' <param name="transformation">Array von Bytes, welches die serialisierte
		''' Entität beinhaltet.</param>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			' The read order must match Serialize exactly: pnr, sptr, breite, dmml, dmmr, tptr,
			' anzt, fptr, anzf. Fields are read purely by position, so reordering a field or
			' changing its type breaks data written before.
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
			' If a read throws, the fields read before it keep their new values and the rest keep
			' their old ones. The stream is still closed.
			Try
				Utility.Deserialize(Of Short)(stream, pnr)
				Utility.Deserialize(Of Short)(stream, sptr)
				Utility.Deserialize(Of Single)(stream, breite)
				Utility.Deserialize(Of Single)(stream, dmml)
				Utility.Deserialize(Of Single)(stream, dmmr)
				Utility.Deserialize(Of Short)(stream, tptr)
				Utility.Deserialize(Of Short)(stream, anzt)
				Utility.Deserialize(Of Short)(stream, fptr)
				Utility.Deserialize(Of Short)(stream, anzf)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub


		''' <summary>
		''' Veranlaßt die Entität zum Klonen.
		''' </summary>
		''' <returns>Neue Instanz des Typs Tkopplungueberblick</returns>
		Public Function Clone() As Tkopplungueberblick Implements ISimpleCloneable(Of Tkopplungueberblick).Clone
			' All fields are value types, so this member-wise copy shares nothing with the
			' original.
			Return New Tkopplungueberblick With _
				{.pnr = pnr, .sptr = sptr, .breite = breite, .dmml = dmml, _
				.dmmr = dmmr, .tptr = tptr, .anzt = anzt, .fptr = fptr, _
				.anzf = anzf}
		End Function


		''' <summary>
		''' Ermittelt den Speicherplatzbedarf in Byte der Struktur.
		''' </summary>
		''' <returns>Speicherbedarf in Byte.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' This must list the same fields as Serialize, because its result sizes the stream
			' there. If Utility.SizeOf gives 2 for a Short and 4 for a Single, the total is 6 × 2
			' + 3 × 4 = 24 bytes.
			Return 0 + Utility.SizeOf(pnr) + Utility.SizeOf(sptr) + _
				Utility.SizeOf(breite) + Utility.SizeOf(dmml) + Utility.SizeOf(dmmr) + _
				Utility.SizeOf(tptr) + Utility.SizeOf(anzt) + Utility.SizeOf(fptr) + _
				Utility.SizeOf(anzf)
		End Function


		''' <summary>
		''' Serialisiert die Entität.
		''' </summary>
		''' <returns>Array von Bytes, welcher die serialisierte Entität
		''' beinhaltet.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim bytes() As Byte = Nothing

			' The stream is created with the size from SizeOf. A field added to Serialize also has
			' to be added to SizeOf, Deserialize and Clone.
			With New Telbetra.Framework.IO.ArchiveStream(SizeOf())
				Try
					.WriteBytes(Utility.Serialize(pnr))
					.WriteBytes(Utility.Serialize(sptr))
					.WriteBytes(Utility.Serialize(breite))
					.WriteBytes(Utility.Serialize(dmml))
					.WriteBytes(Utility.Serialize(dmmr))
					.WriteBytes(Utility.Serialize(tptr))
					.WriteBytes(Utility.Serialize(anzt))
					.WriteBytes(Utility.Serialize(fptr))
					.WriteBytes(Utility.Serialize(anzf))

					' The array is taken before Close runs in Finally. If any write throws, the
					' exception propagates and no array is returned.
					bytes = .ToArray()
				Finally
					.Flush()
					.Close()
				End Try
			End With

			Return bytes
		End Function

#End Region

	End Class

	''' <summary>
	''' Der Typ fasst die Zählerstände der durchzuführenden Kopplungsberechnungen
	''' (kp..) und einige wichtige Zeigerbeziehungen (iKr) zusammen. iKr zeigt auf 
	''' eine Konstruktionsregel, die als Ergebnis die nachfolgenden Kopplungen der angegebenen
	''' Anzahl (kp..) liefert.
	''' </summary>
	Public NotInheritable Class Tkpzaehler
		Implements ISimpleCloneable(Of Tkpzaehler)

		' Interner Name für die Eigenschaft 'kpu'.
		Dim m_kpu As Short
		''' <summary>
		''' Anzahl unbestimmter Kopplungen 
		''' </summary>
		Public Property kpu() As Short
			Get
				Return m_kpu
			End Get
			Set(ByVal Value As Short)
				m_kpu = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'kpt'.
		Dim m_kpt As Short
		''' <summary>
		''' Anzahl Kopplung unter Tür
		''' </summary>
		Public Property kpt() As Short
			Get
				Return m_kpt
			End Get
			Set(ByVal Value As Short)
				m_kpt = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'kpf'.
		Dim m_kpf As Short
		''' <summary>
		''' Anzahl Kopplung unter Festfeld 
		''' </summary>
		Public Property kpf() As Short
			Get
				Return m_kpf
			End Get
			Set(ByVal Value As Short)
				m_kpf = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'kpk'.
		Dim m_kpk As Short
		''' <summary>
		''' Anzahl Kopplung in Konsolen
		''' </summary>
		Public Property kpk() As Short
			Get
				Return m_kpk
			End Get
			Set(ByVal Value As Short)
				m_kpk = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'kpd'.
		Dim m_kpd As Short
		Public Property kpd() As Short
			Get
				Return m_kpd
			End Get
			Set(ByVal Value As Short)
				m_kpd = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'iKr'.
		Dim m_iKr As Short
		Public Property iKr() As Short
			Get
				Return m_iKr
			End Get
			Set(ByVal Value As Short)
				m_iKr = Value
			End Set
		End Property


		''' <summary>
		''' Veranlaßt die Entität zum Klonen.
		''' </summary>
		''' <returns>Instanz des Typs Tkpzaehler</returns>
		Public Function Clone() As Tkpzaehler Implements ISimpleCloneable(Of Tkpzaehler).Clone
			' All fields are Short values, so the copy is fully independent of the original.
			Return New Tkpzaehler With _
				{.kpu = kpu, .kpt = kpt, .kpf = kpf, .kpk = kpk, _
				.kpd = kpd, .iKr = iKr}
		End Function

	End Class

	''' <summary>
	''' Die Entität dient der Aufnahme der Artikelinformationen zu einem Verbinder.
	''' Verbinder werden als Zugaben üblicherweise bei Eckverbindungen 
	''' im AMP bzw. PVC benötigt.
	''' </summary>
	Public NotInheritable Class TKreuzVerbinder
		Implements ISimpleCloneable(Of TKreuzVerbinder), ITransformable

		' Aktuelle Version der Entität.
		Const s_Version As Integer = 1

		''' <summary>
		''' Default-Konstruktor der Klasse.
		''' </summary>
		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' Konstruktor der Klasse.
		''' </summary>
		Public Sub New(ByVal transformation() As Byte)
			MyBase.New()

			' This builds the object straight from bytes produced by Serialize. Any read failure
			' propagates out of the constructor.
			Deserialize(transformation)
		End Sub

		' Interner Name für die Eigenschaft 'sArtNr'.
		Dim m_sArtNr As New Telbetra.Construction.Text.FixedString(20)
		''' <summary>
		''' Artikelnummer.
		''' </summary>
		Public Property sArtNr() As Telbetra.Construction.Text.FixedString
			Get
				Return m_sArtNr
			End Get
			Set(ByVal Value As Telbetra.Construction.Text.FixedString)
				' The setter never keeps the given instance. It builds a new FixedString with the
				' field's current length, which starts at 20 and so stays 20 whatever length Value
				' has.
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_sArtNr = New Telbetra.Construction.Text.FixedString(m_sArtNr.Length, Value)
				End If
			End Set
		End Property

		' Interner Name für die Eigenschaft 'ePreis'.
		Dim m_ePreis As Single
		''' <summary>
		''' Preis pro Stück.
		''' </summary>
		Public Property ePreis() As Single
			Get
				Return m_ePreis
			End Get
			Set(ByVal Value As Single)
				m_ePreis = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'eVerschn'.
		Dim m_eVerschn As Single
		''' <summary>
		''' Länge eines Verschnittstückes in mm.
		''' </summary>
		Public Property eVerschn() As Single
			Get
				Return m_eVerschn
			End Get
			Set(ByVal Value As Single)
				m_eVerschn = Value
			End Set
		End Property

		' Interner Name für die Eigenschaft 'iStckGes'.
		Dim m_iStckGes As Short
		''' <summary>
		''' Anzahl der erforderlichen Elemente.
		''' </summary>
		Public Property iStckGes() As Short
			Get
				Return m_iStckGes
			End Get
			Set(ByVal Value As Short)
				m_iStckGes = Value
			End Set
		End Property


#Region " ITransformable Interface "

		''' <summary>
		''' Die aktuelle Version der Entität.
		''' </summary>
		''' <value>Versionsnummer der Klasse.</value>
		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property


		''' <summary>
		''' Deserialisiert die Entität.
		''' </summary>
		''' <param name="transformation">Array von Bytes, welches die serialisierte
		''' Entität beinhaltet.</param>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
			Try
				' The order sArtNr, ePreis, eVerschn, iStckGes must match Serialize. If
				' Utility.Deserialize takes its target ByRef, VB writes the result back through
				' the sArtNr setter, which re-wraps it at the field's length.
				Utility.Deserialize(stream, sArtNr)
				Utility.Deserialize(Of Single)(stream, ePreis)
				Utility.Deserialize(Of Single)(stream, eVerschn)
				Utility.Deserialize(Of Short)(stream, iStckGes)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub


		''' <summary>
		''' Veranlaßt die Entität zum Klonen.
		''' </summary>
		''' <returns>Neue Instanz des Typs TKreuzVerbinder</returns>
		Public Function Clone() As TKreuzVerbinder Implements ISimpleCloneable(Of TKreuzVerbinder).Clone
			' The cloned sArtNr still goes through the setter, which wraps it again in a new
			' FixedString of the same length.
			Return New TKreuzVerbinder With _
				{.sArtNr = sArtNr.Clone(), .ePreis = ePreis, .eVerschn = eVerschn, _
				.iStckGes = iStckGes}
		End Function


		''' <summary>
		''' Ermittelt den Speicherplatzbedarf in Byte der Struktur.
		''' </summary>
		''' <returns>Speicherbedarf in Byte.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' This must cover the same fields as Serialize, because the result sizes the stream
			' used there.
			Return 0 + Utility.SizeOf(sArtNr) + Utility.SizeOf(ePreis) + _
				Utility.SizeOf(eVerschn) + Utility.SizeOf(iStckGes)
		End Function


		''' <summary>
		''' Serialisiert die Entität.
		''' </summary>
		''' <returns>Array von Bytes, welcher die serialisierte Entität
		''' beinhaltet.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim bytes() As Byte = Nothing

			' The stream is created with the size from SizeOf. Any field change has to be made in
			' SizeOf, Serialize, Deserialize and Clone together.
			With New Telbetra.Framework.IO.ArchiveStream(SizeOf())
				Try
					.WriteBytes(Utility.Serialize(sArtNr))
					.WriteBytes(Utility.Serialize(ePreis))
					.WriteBytes(Utility.Serialize(eVerschn))
					.WriteBytes(Utility.Serialize(iStckGes))

					bytes = .ToArray()
				Finally
					.Flush()
					.Close()
				End Try
			End With

			Return bytes
		End Function

#End Region

	End Class

	''' <summary>
	''' Entität für die Abbildung Einsatzstangen 
	''' </summary>
	Public NotInheritable Class TKSaktAusfProfile
		Implements ISimpleCloneable(Of TKSaktAusfProfile)

		Private m_eStangenLg As Single
		Public Property eStangenLg() As Single
			Get
				Return m_eStangenLg
			End Get
			Set(ByVal Value As Single)
				m_eStangenLg = Value
			End Set
		End Property

		Private m_ePreis As Single
		Public Property ePreis() As Single
			Get
				Return m_ePreis
			End Get
			Set(ByVal Value As Single)
				m_ePreis = Value
			End Set
		End Property

		Private m_iPreisberechnung As Short
		Public Property iPreisberechnung() As Short
			Get
				Return m_iPreisberechnung
			End Get
			Set(ByVal Value As Short)
				m_iPreisberechnung = Value
			End Set
		End Property

		Private m_iPtrProf As Short
		Public Property iPtrProf() As Short
			Get
				Return m_iPtrProf
			End Get
			Set(ByVal Value As Short)
				m_iPtrProf = Value
			End Set
		End Property

		Private m_iAusfNr As Short
		Public Property iAusfNr() As Short
			Get
				Return m_iAusfNr
			End Get
			Set(ByVal Value As Short)
				m_iAusfNr = Value
			End Set
		End Property

		Private m_iDichtVarNr As Short
		Public Property iDichtVarNr() As Short
			Get
				Return m_iDichtVarNr
			End Get
			Set(ByVal Value As Short)
				m_iDichtVarNr = Value
			End Set
		End Property

		Private m_iFarbMerkmale As Short
		Public Property iFarbMerkmale() As Short
			Get
				Return m_iFarbMerkmale
			End Get
			Set(ByVal Value As Short)
				m_iFarbMerkmale = Value
			End Set
		End Property

		Private m_yFarbKz As Byte
		Public Property yFarbKz() As Byte
			Get
				Return m_yFarbKz
			End Get
			Set(ByVal Value As Byte)
				m_yFarbKz = Value
			End Set
		End Property

		Private m_yEinheit As Byte
		Public Property yEinheit() As Byte
			Get
				Return m_yEinheit
			End Get
			Set(ByVal Value As Byte)
				m_yEinheit = Value
			End Set
		End Property

		Private m_sProfArt As Char
		Public Property sProfArt() As Char
			Get
				Return m_sProfArt
			End Get
			Set(ByVal Value As Char)
				m_sProfArt = Value
			End Set
		End Property

		''' <summary>
		''' The five string properties start as String.Empty and reject Nothing, so readers never
		''' see Nothing.
		''' </summary>
		Private m_sProfil As String = String.Empty
		Public Property sProfil() As String
			Get
				Return m_sProfil
			End Get
			Set(ByVal Value As String)
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_sProfil = Value
				End If
			End Set
		End Property

		Private m_sProfilVariante As String = String.Empty
		Public Property sProfilVariante() As String
			Get
				Return m_sProfilVariante
			End Get
			Set(ByVal Value As String)
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_sProfilVariante = Value
				End If
			End Set
		End Property

		Private m_sPaletteA As String = String.Empty
		Public Property sPaletteA() As String
			Get
				Return m_sPaletteA
			End Get
			Set(ByVal Value As String)
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_sPaletteA = Value
				End If
			End Set
		End Property

		Private m_sPaletteI As String = String.Empty
		Public Property sPaletteI() As String
			Get
				Return m_sPaletteI
			End Get
			Set(ByVal Value As String)
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_sPaletteI = Value
				End If
			End Set
		End Property

		Private m_sPreisGrp As String = String.Empty
		Public Property sPreisGrp() As String
			Get
				Return m_sPreisGrp
			End Get
			Set(ByVal Value As String)
				If Value Is Nothing Then
					Throw New ArgumentNullException("value")
				Else
					m_sPreisGrp = Value
				End If
			End Set
		End Property


		''' <summary>
		''' Veranlaßt die Entität zum Klonen.
		''' </summary>
		''' <returns>Neue Instanz des Typs TKSaktAusfProfile.</returns>
		Function Clone() As TKSaktAusfProfile Implements ISimpleCloneable(Of TKSaktAusfProfile).Clone
			' Strings are immutable and the other fields are value types, so sharing the string
			' references still leaves the clone independent.
			Return New TKSaktAusfProfile With _
				{.eStangenLg = eStangenLg, .ePreis = ePreis, _
				.iPreisberechnung = iPreisberechnung, .iPtrProf = iPtrProf, _
				.iAusfNr = iAusfNr, .iDichtVarNr = iDichtVarNr, _
				.iFarbMerkmale = iFarbMerkmale, .yFarbKz = yFarbKz, _
				.yEinheit = yEinheit, .sProfArt = sProfArt, .sProfil = sProfil, _
				.sProfilVariante = sProfilVariante, .sPaletteA = sPaletteA, _
				.sPaletteI = sPaletteI, .sPreisGrp = sPreisGrp}
		End Function


	End Class

End Namespace
