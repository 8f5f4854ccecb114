' Defines value holders made of Short, Single, Boolean and String members and fixed-length arrays.
' Each type's Clone returns a new instance with the same values. The types that hold arrays
' allocate them once in field initializers. Their setters accept only arrays of matching length
' and copy the elements in, so an array obtained from a getter stays bound to its instance. Clone
' relies on this: it builds a fresh instance and copies into that instance's arrays rather than
' sharing them.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Types
Imports Telbetra.Framework.Utility

Namespace Types

	'! Klasse für die An/Umrechnung des Profilsystems auf den Lastfall 'x und 'y (Senkrecht auf Waagerecht u.v.m.)
	Public NotInheritable Class VstInfoAusGlasseite
		Implements ISimpleCloneable(Of VstInfoAusGlasseite)

		''' <summary>
		''' Calls Utility.Initialize on the three arrays with a zero Short. The field initializers
		''' run before this constructor body, so iWas and the others are not Nothing here even
		''' though they are declared further down.
		''' </summary>
		Public Sub New()
			Utility.Initialize(iWas, 0S)
			Utility.Initialize(iIdx, 0S)
			Utility.Initialize(iStdPtr, 0S)
		End Sub

		Public Property bSenkrecht() As Boolean

		Public Property iLageLO() As Short

		Public Property iZusatz() As Short

		Public Property iVerb() As Short

		''' <summary>
		''' Has three elements, indices 0 to 2. iIdx and iStdPtr below are also three-element arrays
		''' with the same rules.
		''' </summary>
		Private m_iWas As Short() = New Short(2) {}

		''' <summary>
		''' Returns the live internal array, so element writes through the getter change this
		''' object. The setter copies in a same-length array, throws ArgumentOutOfRangeException for
		''' any other length and throws ArgumentNullException for Nothing.
		''' </summary>
		Public Property iWas() As Short()
			Get
				Return m_iWas
			End Get
			Set(value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_iWas.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_iWas, value.Length)
			End Set
		End Property

		Private m_iIdx As Short() = New Short(2) {}

		Public Property iIdx() As Short()
			Get
				Return m_iIdx
			End Get
			Set(value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_iIdx.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_iIdx, value.Length)
			End Set
		End Property

		Private m_iStdPtr As Short() = New Short(2) {}

		Public Property iStdPtr() As Short()
			Get
				Return m_iStdPtr
			End Get
			Set(value As Short())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_iStdPtr.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_iStdPtr, value.Length)
			End Set
		End Property

		''' <summary>
		''' Starts from a new instance, whose constructor has already run Initialize. It then
		''' overwrites the scalars and copies each array's elements into the clone's own arrays, so
		''' the two objects share no array.
		''' </summary>
		Public Function Clone() As VstInfoAusGlasseite Implements ISimpleCloneable(Of VstInfoAusGlasseite).Clone
			Dim clon = New VstInfoAusGlasseite()
			clon.bSenkrecht = bSenkrecht
			clon.iLageLO = iLageLO
			clon.iZusatz = iZusatz
			clon.iVerb = iVerb
			Array.Copy(iWas, clon.iWas, iWas.Length)
			Array.Copy(iIdx, clon.iIdx, iIdx.Length)
			Array.Copy(iStdPtr, clon.iStdPtr, iStdPtr.Length)
			Return clon
		End Function
	End Class

	'! Zaehler für aktuelle Aufbau-Nummer (ZNR) und Profildaten (PNR)
	Public NotInheritable Class VstZaehler
		Implements ISimpleCloneable(Of VstZaehler)

		Public Property iFeld() As Short

		Public Property iGlas() As Short

		Public Property iDoIx() As Short

		Public Property iDoIy() As Short

		'! Generell Stufe zum Start
		Public Property iGenerell() As Short

		'! je nach Bauart und Verstärkungsprofil erhöht + Tab
		Public Property iProfIx() As Short

		'! je nach Bauart und Verstärkungsprofil erhöht + Tab
		Public Property iProfIy() As Short

		'! Ausgang Tab - für die ProfilNr
		Public Property iProfile() As Short

		''' <summary>
		''' All eight members are Short values, so the object initializer gives a fully independent
		''' copy.
		''' </summary>
		Public Function Clone() As VstZaehler Implements ISimpleCloneable(Of VstZaehler).Clone
			Return New VstZaehler With {
				.iFeld = iFeld,
				.iGlas = iGlas,
				.iDoIx = iDoIx,
				.iDoIy = iDoIy,
				.iGenerell = iGenerell,
				.iProfIx = iProfIx,
				.iProfIy = iProfIy,
				.iProfile = iProfile
			}
		End Function
	End Class

	'! Beschreibung eines Profils das gefunden wurde bzw. umgerechnet werden kann (ParameterStruktur)
	Public NotInheritable Class VstListe
		Implements ISimpleCloneable(Of VstListe)

		'! Was gefunden wurde bzw. umgerechnet werden soll
		Public Property iWas() As Short

		'! Fundstelle bzw. umzurechnendes Profil (IDX – Nummer)
		Public Property iIdx() As Short

		'! Fundstelle bzw. umzurechnendes Profil in der Suchliste
		Public Property iStdPtr() As Short

		''' <summary>
		''' Copies the three Short values, so nothing is shared with the original.
		''' </summary>
		Public Function Clone() As VstListe Implements ISimpleCloneable(Of VstListe).Clone
			Return New VstListe With {
				.iWas = iWas,
				.iIdx = iIdx,
				.iStdPtr = iStdPtr
			}
		End Function
	End Class

	'! Bestimmung der Eisen- bzw. Glasanteile jeder Berechnungstufe für die Ecklast. lastbildung
	Public NotInheritable Class VstBerechnungLgZugabe
		Implements ISimpleCloneable(Of VstBerechnungLgZugabe)

		''' <summary>
		''' Calls Utility.Initialize with 0.0F on each of the five arrays created by the field
		''' initializers below.
		''' </summary>
		Public Sub New()
			Utility.Initialize(eGF, 0.0F)
			Utility.Initialize(eFF, 0.0F)
			Utility.Initialize(eGP, 0.0F)
			Utility.Initialize(eEP, 0.0F)
			Utility.Initialize(eBL, 0.0F)
		End Sub

		''' <summary>
		''' New Single(1) {} has indices 0 and 1, so each of the five arrays in this class holds
		''' exactly two values. Its setter accepts only two-element arrays.
		''' </summary>
		Private m_eGF As Single() = New Single(1) {}

		'! GF Gesamtscheibenanteil einer Berechnungsstufe
		Public Property eGF() As Single()
			Get
				Return m_eGF
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eGF.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eGF, value.Length)
			End Set
		End Property

		Private m_eFF As Single() = New Single(1) {}

		'! FF gesamter Füllfläche einer Berechnungsstufe
		Public Property eFF() As Single()
			Get
				Return m_eFF
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eFF.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eFF, value.Length)
			End Set
		End Property

		Private m_eGP As Single() = New Single(1) {}

		'! GP Glaseinstand des Profils
		Public Property eGP() As Single()
			Get
				Return m_eGP
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eGP.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eGP, value.Length)
			End Set
		End Property

		Private m_eEP As Single() = New Single(1) {}

		'! EP Profil - Eckausbildung einer Berechnungsstufe
		Public Property eEP() As Single()
			Get
				Return m_eEP
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eEP.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eEP, value.Length)
			End Set
		End Property

		Private m_eBL As Single() = New Single(1) {}

		''' <summary>
		''' Follows the same contract as the four arrays above: the getter returns the live array,
		''' the setter copies in, and two elements are required.
		''' </summary>
		Public Property eBL() As Single()
			Get
				Return m_eBL
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_eBL.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_eBL, value.Length)
			End Set
		End Property

		''' <summary>
		''' Copies each two-element array into the new instance's own arrays. The class has no
		''' scalar members, so these five copies are its whole state.
		''' </summary>
		Public Function Clone() As VstBerechnungLgZugabe Implements ISimpleCloneable(Of VstBerechnungLgZugabe).Clone
			Dim clon = New VstBerechnungLgZugabe()
			Array.Copy(eGF, clon.eGF, eGF.Length)
			Array.Copy(eFF, clon.eFF, eFF.Length)
			Array.Copy(eGP, clon.eGP, eGP.Length)
			Array.Copy(eEP, clon.eEP, eEP.Length)
			Array.Copy(eBL, clon.eBL, eBL.Length)
			Return clon
		End Function
	End Class

	'! Parameter für den Aufbau der IX/IY Suchlisten (VstL)
	Public NotInheritable Class VstIxIyErmittlung
		Implements ISimpleCloneable(Of VstIxIyErmittlung)

		Public Property iWas() As Short

		Public Property iIdx() As Short

		Public Property iStufe() As Short

		Public Property iIdxProf() As Short

		Public Property iAufbauNr() As Short

		Public Property bWeiterSuchen() As Boolean

		''' <summary>
		''' Never Nothing: it starts as String.Empty and the setter throws ArgumentNullException for
		''' Nothing. An empty string is accepted.
		''' </summary>
		Private m_sListeAufbauNr As String = String.Empty

		'! Liste mit den gefundenen AufbauNr's
		Public Property sListeAufbauNr() As String
			Get
				Return m_sListeAufbauNr
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				m_sListeAufbauNr = value
			End Set
		End Property

		''' <summary>
		''' Copies the scalars and the string reference. Strings are immutable, so the clone and the
		''' original cannot affect each other through sListeAufbauNr.
		''' </summary>
		Public Function Clone() As VstIxIyErmittlung Implements ISimpleCloneable(Of VstIxIyErmittlung).Clone
			Return New VstIxIyErmittlung With {
				.iWas = iWas,
				.iIdx = iIdx,
				.iStufe = iStufe,
				.iIdxProf = iIdxProf,
				.iAufbauNr = iAufbauNr,
				.bWeiterSuchen = bWeiterSuchen,
				.sListeAufbauNr = sListeAufbauNr
			}
		End Function
	End Class

	Public NotInheritable Class VstAnliegendeFelder
		Implements ISimpleCloneable(Of VstAnliegendeFelder)

		Public Property iFeldNr() As Short

		Public Property iFeldSeite() As Short

		Public Property bFibFeld() As Boolean

		Public Property bStulpfluegel() As Boolean

		''' <summary>
		''' Copies all eight members, including the four properties declared after this method. Each
		''' is a Short or a Boolean, so nothing is shared.
		''' </summary>
		Public Function Clone() As VstAnliegendeFelder Implements ISimpleCloneable(Of VstAnliegendeFelder).Clone
			Return New VstAnliegendeFelder With {
				.iFeldNr = iFeldNr,
				.iFeldSeite = iFeldSeite,
				.bFibFeld = bFibFeld,
				.bStulpfluegel = bStulpfluegel,
				.iWas = iWas,
				.iIdx = iIdx,
				.iLage = iLage,
				.iBldSeite = iBldSeite
			}
		End Function

		Public Property iWas() As Short

		Public Property iIdx() As Short

		Public Property iLage() As Short

		Public Property iBldSeite() As Short
	End Class

End Namespace
