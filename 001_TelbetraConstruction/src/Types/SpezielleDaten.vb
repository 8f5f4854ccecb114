' Holds a mixed set of scalars, strings, fixed-size arrays and two FixedStringCollection values,
' with no serialization, only a field-by-field Clone. The array properties share one rule: the
' getter hands out the internal array, and the setter copies elements into it. The array object
' therefore stays the same for the life of an instance, and references obtained earlier see later
' assignments. The constructor gives the arrays their start values, and Clone relies on those
' arrays existing in the new instance so it can copy into them.
Imports Telbetra.Construction.Text


Namespace Types

	Public NotInheritable Class SpezielleDaten
		Implements ISimpleCloneable(Of SpezielleDaten)


		Public Sub New()
			' Each fixed-size array is passed to Utility.Initialize with its start value. The two
			' string arrays get String.Empty, because their elements are otherwise Nothing.
			Utility.Initialize(Of Short)(Me.iPtrVgTab, 0)
			Utility.Initialize(Of Short)(Me.iIdxf, 0)
			Utility.Initialize(Of Boolean)(Me.bKlinkschnitt, False)
			Utility.Initialize(Of String)(Me.sEckvb, String.Empty)
			Utility.Initialize(Of Short)(Me.iIdxAns, 0)
			Utility.Initialize(Of Short)(Me.iEckVbTyp, 0)
			Utility.Initialize(Of String)(Me.sTexte, String.Empty)
		End Sub


		''' <summary>
		''' Verglaste (100x50) Position in X
		''' </summary>
		Public Property eVx() As Single
			Get
				Return Me.m_eVx
			End Get
			Set(ByVal value As Single)
				Me.m_eVx = value
			End Set
		End Property
		Private m_eVx As Single

		''' <summary>
		''' Verglaste (100x50) Position in Y
		''' </summary>
		Public Property eVy() As Single
			Get
				Return Me.m_eVy
			End Get
			Set(ByVal value As Single)
				Me.m_eVy = value
			End Set
		End Property
		Private m_eVy As Single

		Public Property eVx2() As Single
			Get
				Return Me.m_eVx2
			End Get
			Set(ByVal value As Single)
				Me.m_eVx2 = value
			End Set
		End Property
		Private m_eVx2 As Single

		Public Property eVy2() As Single
			Get
				Return Me.m_eVy2
			End Get
			Set(ByVal value As Single)
				Me.m_eVy2 = value
			End Set
		End Property
		Private m_eVy2 As Single

		''' <summary>
		''' Abzug Quetschung
		''' </summary>
		Public Property eAbzugQuetschung() As Single
			Get
				Return Me.m_eAbzugQuetschung
			End Get
			Set(ByVal value As Single)
				Me.m_eAbzugQuetschung = value
			End Set
		End Property
		Private m_eAbzugQuetschung As Single

		Public Property iVstKat() As Short
			Get
				Return Me.m_iVstKat
			End Get
			Set(ByVal value As Short)
				Me.m_iVstKat = value
			End Set
		End Property
		Private m_iVstKat As Short

		''' <summary>
		''' Kennziffer windlast
		''' </summary>
		Public Property sWindlastKennung() As String
			Get
				Return Me.m_sWindlastKennung
			End Get
			Set(ByVal value As String)
				' The string properties reject Nothing and start as String.Empty, so readers can
				' use them without a null test.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				Me.m_sWindlastKennung = value
			End Set
		End Property
		Private m_sWindlastKennung As String = String.Empty

		''' <summary>
		''' Windzone
		''' </summary>
		Public Property iWindZone() As Short
			Get
				Return Me.m_iWindZone
			End Get
			Set(ByVal value As Short)
				Me.m_iWindZone = value
			End Set
		End Property
		Private m_iWindZone As Short

		''' <summary>
		''' kombinierter Preisstand Materialpreiskennzeichen.
		''' (- wird aus der *.prd)
		''' </summary>
		Public Property iTagPreisMatPr() As Short
			Get
				Return Me.m_iTagPreisMatPr
			End Get
			Set(ByVal value As Short)
				Me.m_iTagPreisMatPr = value
			End Set
		End Property
		Private m_iTagPreisMatPr As Short

		''' <summary>
		''' kombinierter Preisstand Materialpreiskennzeichen.
		''' (- wird aus der *.prd)
		''' </summary>
		Public Property iMonatPreisMatPr() As Short
			Get
				Return Me.m_iMonatPreisMatPr
			End Get
			Set(ByVal value As Short)
				Me.m_iMonatPreisMatPr = value
			End Set
		End Property
		Private m_iMonatPreisMatPr As Short

		''' <summary>
		''' kombinierter Preisstand Materialpreiskennzeichen.
		''' (- wird aus der *.prd)
		''' </summary>
		Public Property iJahrPreisMatPr() As Short
			Get
				Return Me.m_iJahrPreisMatPr
			End Get
			Set(ByVal value As Short)
				Me.m_iJahrPreisMatPr = value
			End Set
		End Property
		Private m_iJahrPreisMatPr As Short

		''' <summary>
		''' Tuer Skizzenbilder *.emf, nicht *.wmf
		''' </summary>
		Public Property bTuerblattSkizzenFormatIstEmf() As Boolean
			Get
				Return Me.m_bTuerblattSkizzenFormatIstEmf
			End Get
			Set(ByVal value As Boolean)
				Me.m_bTuerblattSkizzenFormatIstEmf = value
			End Set
		End Property
		Private m_bTuerblattSkizzenFormatIstEmf As Boolean

		''' <summary>
		''' Vergleiche beim Laden gegen die Eigenschaften der Version 2.1.5
		''' </summary>
		Public Property bVergleicheGegenV2() As Boolean
			Get
				Return Me.m_bVergleicheGegenV2
			End Get
			Set(ByVal value As Boolean)
				Me.m_bVergleicheGegenV2 = value
			End Set
		End Property
		Private m_bVergleicheGegenV2 As Boolean

		Public Property bOfwGr180() As Boolean
			Get
				Return Me.m_bOfwGr180
			End Get
			Set(ByVal value As Boolean)
				Me.m_bOfwGr180 = value
			End Set
		End Property
		Private m_bOfwGr180 As Boolean

		''' <summary>
		''' Stopkennzeichen aus ERF-Erfassen
		''' </summary>
		Public Property bErfErrVorhanden() As Boolean
			Get
				Return Me.m_bErfErrVorhanden
			End Get
			Set(ByVal value As Boolean)
				Me.m_bErfErrVorhanden = value
			End Set
		End Property
		Private m_bErfErrVorhanden As Boolean

		''' <summary>
		''' Fenster *.fst oder Tür *.tst
		''' </summary>
		Public Property bTypFenster() As Boolean
			Get
				Return Me.m_bTypFenster
			End Get
			Set(ByVal value As Boolean)
				Me.m_bTypFenster = value
			End Set
		End Property
		Private m_bTypFenster As Boolean

		''' <summary>
		''' Artikel vorhanden
		''' </summary>
		Public Property bArtikelVorhanden() As Boolean
			Get
				Return Me.m_bArtikelVorhanden
			End Get
			Set(ByVal value As Boolean)
				Me.m_bArtikelVorhanden = value
			End Set
		End Property
		Private m_bArtikelVorhanden As Boolean

		''' <summary>
		''' Einlesen von TELBETRA.INI
		''' </summary>
		Public Property bKlaesmwIniGelesen() As Boolean
			Get
				Return Me.m_bKlaesmwIniGelesen
			End Get
			Set(ByVal value As Boolean)
				Me.m_bKlaesmwIniGelesen = value
			End Set
		End Property
		Private m_bKlaesmwIniGelesen As Boolean

		''' <summary>
		''' Kopiere Beschlagsdateien nur bei bedarf
		''' </summary>
		Public Property bBeschlagsDateienKopieren() As Boolean
			Get
				Return Me.m_bBeschlagsDateienKopieren
			End Get
			Set(ByVal value As Boolean)
				Me.m_bBeschlagsDateienKopieren = value
			End Set
		End Property
		Private m_bBeschlagsDateienKopieren As Boolean

		''' <summary>
		''' in Fibi Biegeteilberechnung
		''' </summary>
		Public Property bBiegeteilberechnung() As Boolean
			Get
				Return Me.m_bBiegeteilberechnung
			End Get
			Set(ByVal value As Boolean)
				Me.m_bBiegeteilberechnung = value
			End Set
		End Property
		Private m_bBiegeteilberechnung As Boolean

		Public Property bBeschlagUK() As Boolean
			Get
				Return Me.m_bBeschlagUK
			End Get
			Set(ByVal value As Boolean)
				Me.m_bBeschlagUK = value
			End Set
		End Property
		Private m_bBeschlagUK As Boolean

		Public Property eKgRollProf() As Single
			Get
				Return Me.m_eKgRollProf
			End Get
			Set(ByVal value As Single)
				Me.m_eKgRollProf = value
			End Set
		End Property
		Private m_eKgRollProf As Single

		Public Property ePreisBeschlag() As Single
			Get
				Return Me.m_ePreisBeschlag
			End Get
			Set(ByVal value As Single)
				Me.m_ePreisBeschlag = value
			End Set
		End Property
		Private m_ePreisBeschlag As Single

		Public Property ePreisGlas() As Single
			Get
				Return Me.m_ePreisGlas
			End Get
			Set(ByVal value As Single)
				Me.m_ePreisGlas = value
			End Set
		End Property
		Private m_ePreisGlas As Single

		Public Property iAnzMkFalz() As Short
			Get
				Return Me.m_iAnzMkFalz
			End Get
			Set(ByVal value As Short)
				Me.m_iAnzMkFalz = value
			End Set
		End Property
		Private m_iAnzMkFalz As Short

		Public Property iLfdBogenNr() As Short
			Get
				Return Me.m_iLfdBogenNr
			End Get
			Set(ByVal value As Short)
				Me.m_iLfdBogenNr = value
			End Set
		End Property
		Private m_iLfdBogenNr As Short

		Public Property iLfdSWNr() As Short
			Get
				Return Me.m_iLfdSWNr
			End Get
			Set(ByVal value As Short)
				Me.m_iLfdSWNr = value
			End Set
		End Property
		Private m_iLfdSWNr As Short

		Public Property iZusProf() As Short
			Get
				Return Me.m_iZusProf
			End Get
			Set(ByVal value As Short)
				Me.m_iZusProf = value
			End Set
		End Property
		Private m_iZusProf As Short

		Public Property iZusAusf() As Short
			Get
				Return Me.m_iZusAusf
			End Get
			Set(ByVal value As Short)
				Me.m_iZusAusf = value
			End Set
		End Property
		Private m_iZusAusf As Short

		Public Property iZusZeit() As Short
			Get
				Return Me.m_iZusZeit
			End Get
			Set(ByVal value As Short)
				Me.m_iZusZeit = value
			End Set
		End Property
		Private m_iZusZeit As Short

		Public Property iZusZusatz() As Short
			Get
				Return Me.m_iZusZusatz
			End Get
			Set(ByVal value As Short)
				Me.m_iZusZusatz = value
			End Set
		End Property
		Private m_iZusZusatz As Short

		Public Property iAnzGll() As Short
			Get
				Return Me.m_iAnzGll
			End Get
			Set(ByVal value As Short)
				Me.m_iAnzGll = value
			End Set
		End Property
		Private m_iAnzGll As Short

		Public Property iPtrVgTab() As Short()
			Get
				Return Me.m_iPtrVgTab
			End Get
			Set(ByVal value As Short())
				' All array setters follow the same three steps: reject Nothing, reject a length
				' mismatch, then copy element by element into the existing array.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				' The length must match exactly. For example, assigning a two-element array here
				' throws ArgumentOutOfRangeException, because the field holds three elements.
				If Me.m_iPtrVgTab.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				' The copy goes into the existing array rather than swapping references. The
				' caller's array stays independent of this object afterwards.
				Array.Copy(value, Me.m_iPtrVgTab, value.Length)
			End Set
		End Property
		''' <summary>
		''' The VB bound 2 gives indices 0 to 2, so this array has three elements. The same holds
		''' for the other (2) arrays in this class.
		''' </summary>
		Private m_iPtrVgTab(2) As Short

		Public Property iLauf() As Short
			Get
				Return Me.m_iLauf
			End Get
			Set(ByVal value As Short)
				Me.m_iLauf = value
			End Set
		End Property
		Private m_iLauf As Short

		Public Property iIdxf() As Short()
			Get
				Return Me.m_iIdxf
			End Get
			Set(ByVal value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				If Me.m_iIdxf.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_iIdxf, value.Length)
			End Set
		End Property
		Private m_iIdxf(2) As Short

		Public Property bKlinkschnitt() As Boolean()
			Get
				Return Me.m_bKlinkschnitt
			End Get
			Set(ByVal value As Boolean())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				If Me.m_bKlinkschnitt.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_bKlinkschnitt, value.Length)
			End Set
		End Property
		Private m_bKlinkschnitt(2) As Boolean

		Public Property sEckvb() As String()
			Get
				Return Me.m_sEckvb
			End Get
			Set(ByVal value As String())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				If Me.m_sEckvb.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_sEckvb, value.Length)
			End Set
		End Property
		''' <summary>
		''' Unlike the numeric arrays, this string array starts with Nothing elements until the
		''' constructor fills them with String.Empty.
		''' </summary>
		Private m_sEckvb(2) As String

		Public Property iIdxAns() As Short()
			Get
				Return Me.m_iIdxAns
			End Get
			Set(ByVal value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				If Me.m_iIdxAns.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_iIdxAns, value.Length)
			End Set
		End Property
		Private m_iIdxAns(2) As Short

		Public Property iEckVbTyp() As Short()
			Get
				Return Me.m_iEckVbTyp
			End Get
			Set(ByVal value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				If Me.m_iEckVbTyp.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_iEckVbTyp, value.Length)
			End Set
		End Property
		Private m_iEckVbTyp(2) As Short

		Public Property sAnschlussTyp() As FixedStringCollection
			Get
				Return Me.m_sAnschlussTyp
			End Get
			Set(ByVal value As FixedStringCollection)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				' Unlike the array properties, the collection is stored by reference, so the
				' caller and this object share it after assignment.
				Me.m_sAnschlussTyp = value
			End Set
		End Property
		''' <summary>
		''' Both collections are created at field initialization, so neither getter returns Nothing
		''' before the first assignment.
		''' </summary>
		Private m_sAnschlussTyp As New FixedStringCollection(2, 1)

		Public Property sVerbTyp() As FixedStringCollection
			Get
				Return Me.m_sVerbTyp
			End Get
			Set(ByVal value As FixedStringCollection)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_sVerbTyp = value
			End Set
		End Property
		Private m_sVerbTyp As New FixedStringCollection(2, 1)

		Public Property sTexte() As String()
			Get
				Return Me.m_sTexte
			End Get
			Set(ByVal value As String())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				If Me.m_sTexte.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_sTexte, value.Length)
			End Set
		End Property
		''' <summary>
		''' The bound 3 gives four elements here, one more than the other arrays.
		''' </summary>
		Private m_sTexte(3) As String

		''' <summary>
		''' In der Fibi die Beschlagsgruppenbezeichnungen, in Fenfab die Griffblobbezeichnung
		''' </summary>
		''' <remarks>
		'''	sGrdBlobBeschlag ist vom Typ string -> Länge wird auf 80 gesetzt
		'''	darf *nur* in der FIBI gesetzt/übertragen und abgespeichert werden
		'''</remarks>
		Public Property sGrdBlobBeschlag() As String
			Get
				Return Me.m_sGrdBlobBeschlag
			End Get
			Set(ByVal value As String)
				' The setter rejects only Nothing and stores the string as given, with no length
				' applied.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_sGrdBlobBeschlag = value
			End Set
		End Property
		Private m_sGrdBlobBeschlag As String = String.Empty

		''' <summary>
		''' Beim Leisten kann zusätzlich ein Construction Element erzeugt werden, welches zur Laufzeit nicht verwendet wird.
		''' </summary>
		Public Property bErzeugeConstructionElementInAuswertung() As Boolean
			Get
				Return Me.m_bErzeugeConstructionElementInAuswertung
			End Get
			Set(ByVal value As Boolean)
				Me.m_bErzeugeConstructionElementInAuswertung = value
			End Set
		End Property
		Private m_bErzeugeConstructionElementInAuswertung As Boolean = False


#Region "ISimpleCloneable(Of SpezielleDaten) Members"

		Public Function Clone() As SpezielleDaten Implements ISimpleCloneable(Of SpezielleDaten).Clone
			' The constructor has already created and initialized the new instance's arrays, which
			' the Array.Copy calls below write into.
			Dim result As New SpezielleDaten()

			' Scalars and strings are copied directly. Strings are immutable, so sharing their
			' references does not link the two objects.
			result.eVx = Me.eVx
			result.eVy = Me.eVy
			result.eVx2 = Me.eVx2
			result.eVy2 = Me.eVy2
			result.eAbzugQuetschung = Me.eAbzugQuetschung
			result.iVstKat = Me.iVstKat
			result.sWindlastKennung = Me.sWindlastKennung
			result.iWindZone = Me.iWindZone
			result.iTagPreisMatPr = Me.iTagPreisMatPr
			result.iMonatPreisMatPr = Me.iMonatPreisMatPr
			result.iJahrPreisMatPr = Me.iJahrPreisMatPr
			result.bTuerblattSkizzenFormatIstEmf = Me.bTuerblattSkizzenFormatIstEmf
			result.bVergleicheGegenV2 = Me.bVergleicheGegenV2
			result.bOfwGr180 = Me.bOfwGr180
			result.bErfErrVorhanden = Me.bErfErrVorhanden
			result.bTypFenster = Me.bTypFenster
			result.bArtikelVorhanden = Me.bArtikelVorhanden
			result.bKlaesmwIniGelesen = Me.bKlaesmwIniGelesen
			result.bBeschlagsDateienKopieren = Me.bBeschlagsDateienKopieren
			result.bBiegeteilberechnung = Me.bBiegeteilberechnung
			result.bBeschlagUK = Me.bBeschlagUK
			result.eKgRollProf = Me.eKgRollProf
			result.ePreisBeschlag = Me.ePreisBeschlag
			result.ePreisGlas = Me.ePreisGlas
			result.iAnzMkFalz = Me.iAnzMkFalz
			result.iLfdBogenNr = Me.iLfdBogenNr
			result.iLfdSWNr = Me.iLfdSWNr
			result.iZusProf = Me.iZusProf
			result.iZusAusf = Me.iZusAusf
			result.iZusZeit = Me.iZusZeit
			result.iZusZusatz = Me.iZusZusatz
			result.iAnzGll = Me.iAnzGll

			' The getter returns the clone's own array, so Array.Copy fills it in place without
			' going through the setter. Afterwards the two instances share no array.
			Array.Copy(Me.iPtrVgTab, result.iPtrVgTab, Me.iPtrVgTab.Length)

			result.iLauf = Me.iLauf

			Array.Copy(Me.iIdxf, result.iIdxf, Me.iIdxf.Length)
			Array.Copy(Me.bKlinkschnitt, result.bKlinkschnitt, Me.bKlinkschnitt.Length)

			' The string arrays go through Utility.Clone with both arrays, while the Short and
			' Boolean arrays use Array.Copy.
			Utility.Clone(Me.sEckvb, result.sEckvb)

			Array.Copy(Me.iIdxAns, result.iIdxAns, Me.iIdxAns.Length)
			Array.Copy(Me.iEckVbTyp, result.iEckVbTyp, Me.iEckVbTyp.Length)

			' Each collection is cloned before the setter stores the reference, so the clone does
			' not share the original's collections.
			result.sAnschlussTyp = Me.sAnschlussTyp.Clone()
			result.sVerbTyp = Me.sVerbTyp.Clone()

			Utility.Clone(Me.sTexte, result.sTexte)

			' The last two fields are copied as well, so every property of the class appears in
			' Clone.
			result.sGrdBlobBeschlag = Me.sGrdBlobBeschlag
			result.bErzeugeConstructionElementInAuswertung = Me.bErzeugeConstructionElementInAuswertung

			Return result
		End Function

#End Region

	End Class

End Namespace
