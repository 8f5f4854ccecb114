Option Explicit On
Imports Telbetra.Framework.IO

Namespace Types
	''' <summary>
	''' Integer bounds, Single measures, one Char and ten Strings. Every member is a value type or
	''' an immutable String, so Clone's member-by-member copy shares nothing mutable.
	''' </summary>
	Public NotInheritable Class THSkantelDaten
		Implements ISimpleCloneable(Of THSkantelDaten)


#Region "Felder"

		''' <summary>
		''' These bounds are Integer, while THSkantelKopf and THSkantelTyp use Int16. Values moved
		''' into those types must fit in -32768 to 32767.
		''' </summary>
		Private m_iVon As Integer
		''' <summary>
		''' This upper bound pairs with m_iVon, and both start at 0, so a new instance holds the
		''' range 0 to 0 until the setters run.
		''' </summary>
		Private m_iBis As Integer
		''' <summary>
		''' This is a second Integer pair of bounds, separate from m_iVon and m_iBis. No code here
		''' ties one pair to the other, so each pair can be set alone.
		''' </summary>
		Private m_iVonL As Integer
		Private m_iBisL As Integer
		''' <summary>
		''' This starts as False, the Boolean default, and stays so unless bDrehbar is set.
		''' </summary>
		Private m_bDrehbar As Boolean
		''' <summary>
		''' Every Single field starts at 0. A Single keeps only about seven significant digits, so a
		''' whole number such as 16777217 is stored as 16777216.
		''' </summary>
		Private m_eBrVon As Single
		Private m_eBrBis As Single
		Private m_eDiVon As Single
		Private m_eDiBis As Single
		Private m_eLgVon As Single
		Private m_eMaxLg As Single
		Private m_eBreite As Single
		Private m_eDicke As Single
		Private m_eVerschn As Single
		Private m_eGeduldVers As Single
		Private m_eLgZugabe As Single
		''' <summary>
		''' This is a Char, not a String: it holds exactly one character and defaults to ChrW(0).
		''' </summary>
		Private m_sStckPreis As Char
		''' <summary>
		''' All String fields start as String.Empty, and every setter throws ArgumentNullException
		''' on Nothing, so reads never return Nothing.
		''' </summary>
		Private m_sKantelNr As [String] = [String].Empty
		Private m_sBez As [String] = [String].Empty
		Private m_sKantelAufbau As [String] = [String].Empty
		Private m_sProduktGruppe As [String] = [String].Empty
		Private m_sLieferant As [String] = [String].Empty
		Private m_sDrucktext As [String] = [String].Empty
		Private m_sHolzAusf As [String] = [String].Empty
		Private m_sHolzArt As [String] = [String].Empty
		Private m_sKantFormA As [String] = [String].Empty
		Private m_sKantFormI As [String] = [String].Empty

#End Region

#Region "Eigenschaften"

		''' <summary>
		''' No setter checks one value against another. For example, an iVon above iBis is stored as
		''' given.
		''' </summary>
		Public Property iVon() As Integer
			Get
				' The getter hands back the stored field with no conversion, so it returns 0 on a
				' new instance.
				Return m_iVon
			End Get
			Set(ByVal value As Integer)
				m_iVon = value
			End Set
		End Property

		''' <summary>
		''' This is a plain get and set with no range check. A negative value or one below iVon is
		''' stored unchanged.
		''' </summary>
		Public Property iBis() As Integer
			Get
				Return m_iBis
			End Get
			Set(ByVal value As Integer)
				m_iBis = value
			End Set
		End Property

		''' <summary>
		''' This setter also accepts any Integer, including values outside the iVon to iBis range.
		''' </summary>
		Public Property iVonL() As Integer
			Get
				Return m_iVonL
			End Get
			Set(ByVal value As Integer)
				m_iVonL = value
			End Set
		End Property

		Public Property iBisL() As Integer
			Get
				Return m_iBisL
			End Get
			Set(ByVal value As Integer)
				m_iBisL = value
			End Set
		End Property

		''' <summary>
		''' This is read and written with no side effects, and Clone copies it directly.
		''' </summary>
		Public Property bDrehbar() As Boolean
			Get
				Return m_bDrehbar
			End Get
			Set(ByVal value As Boolean)
				m_bDrehbar = value
			End Set
		End Property

		''' <summary>
		''' The setter accepts any Single, including negative numbers, NaN and infinity. Clone
		''' carries such values over as they are.
		''' </summary>
		Public Property eBrVon() As Single
			Get
				Return m_eBrVon
			End Get
			Set(ByVal value As Single)
				m_eBrVon = value
			End Set
		End Property

		Public Property eBrBis() As Single
			Get
				Return m_eBrBis
			End Get
			Set(ByVal value As Single)
				m_eBrBis = value
			End Set
		End Property

		Public Property eDiVon() As Single
			Get
				Return m_eDiVon
			End Get
			Set(ByVal value As Single)
				m_eDiVon = value
			End Set
		End Property

		Public Property eDiBis() As Single
			Get
				Return m_eDiBis
			End Get
			Set(ByVal value As Single)
				m_eDiBis = value
			End Set
		End Property

		Public Property eLgVon() As Single
			Get
				Return m_eLgVon
			End Get
			Set(ByVal value As Single)
				m_eLgVon = value
			End Set
		End Property

		''' <summary>
		''' Nothing here compares eMaxLg with eLgVon, so a maximum below the lower length can be
		''' stored.
		''' </summary>
		Public Property eMaxLg() As Single
			Get
				Return m_eMaxLg
			End Get
			Set(ByVal value As Single)
				m_eMaxLg = value
			End Set
		End Property

		Public Property eBreite() As Single
			Get
				Return m_eBreite
			End Get
			Set(ByVal value As Single)
				m_eBreite = value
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

		Public Property eVerschn() As Single
			Get
				Return m_eVerschn
			End Get
			Set(ByVal value As Single)
				m_eVerschn = value
			End Set
		End Property

		Public Property eGeduldVers() As Single
			Get
				Return m_eGeduldVers
			End Get
			Set(ByVal value As Single)
				m_eGeduldVers = value
			End Set
		End Property

		''' <summary>
		''' Like the other Single measures, this is stored exactly as given, with no rounding or
		''' clamping.
		''' </summary>
		Public Property eLgZugabe() As Single
			Get
				Return m_eLgZugabe
			End Get
			Set(ByVal value As Single)
				m_eLgZugabe = value
			End Set
		End Property

		''' <summary>
		''' Char is a value type, so this setter has no Nothing check. In Visual Basic, assigning
		''' Nothing to a Char gives ChrW(0), the same value the field starts with.
		''' </summary>
		Public Property sStckPreis() As Char
			Get
				Return m_sStckPreis
			End Get
			Set(ByVal value As Char)
				m_sStckPreis = value
			End Set
		End Property

		''' <summary>
		''' Only Nothing is rejected. String.Empty, whitespace and text of any length are stored as
		''' given.
		''' </summary>
		Public Property sKantelNr() As [String]
			Get
				Return m_sKantelNr
			End Get
			Set(ByVal value As [String])
				' The check runs before the assignment, so a rejected call throws and leaves the
				' previous text in the field.
				If value Is Nothing Then
					' The exception names "value", the setter parameter, not the property, so
					' callers see that name in the message.
					Throw New ArgumentNullException("value")
				End If
				m_sKantelNr = value
			End Set
		End Property

		''' <summary>
		''' This setter follows the same rule as sKantelNr: it throws on Nothing and accepts any
		''' other text.
		''' </summary>
		Public Property sBez() As [String]
			Get
				Return m_sBez
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sBez = value
			End Set
		End Property

		Public Property sKantelAufbau() As [String]
			Get
				Return m_sKantelAufbau
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sKantelAufbau = value
			End Set
		End Property

		Public Property sProduktGruppe() As [String]
			Get
				Return m_sProduktGruppe
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sProduktGruppe = value
			End Set
		End Property

		Public Property sLieferant() As [String]
			Get
				Return m_sLieferant
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sLieferant = value
			End Set
		End Property

		Public Property sDrucktext() As [String]
			Get
				Return m_sDrucktext
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sDrucktext = value
			End Set
		End Property

		Public Property sHolzAusf() As [String]
			Get
				Return m_sHolzAusf
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sHolzAusf = value
			End Set
		End Property

		Public Property sHolzArt() As [String]
			Get
				Return m_sHolzArt
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sHolzArt = value
			End Set
		End Property

		Public Property sKantFormA() As [String]
			Get
				Return m_sKantFormA
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sKantFormA = value
			End Set
		End Property

		''' <summary>
		''' This setter is the last of the ten String setters, and each of them repeats the Nothing
		''' check separately.
		''' </summary>
		Public Property sKantFormI() As [String]
			Get
				Return m_sKantFormI
			End Get
			Set(ByVal value As [String])
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sKantFormI = value
			End Set
		End Property

#End Region

#Region "Methoden"

		''' <summary>
		''' Copies every property through its setter. The String checks cannot fire because no
		''' source is Nothing. A field added to the class needs a line here too, or copies silently
		''' get its default.
		''' </summary>
		Public Function Clone() As THSkantelDaten Implements ISimpleCloneable(Of THSkantelDaten).Clone
			' A new instance starts with 0, False, ChrW(0) and String.Empty, and each assignment
			' below replaces one of those defaults.
			Dim result As New THSkantelDaten

			' Copying goes through the public properties, so any check added to a setter later
			' also runs during Clone.
			result.iVon = iVon
			result.iBis = iBis
			result.iVonL = iVonL
			result.iBisL = iBisL
			' The Boolean and the Single values below are copied by value, so the clone holds its
			' own numbers.
			result.bDrehbar = bDrehbar
			result.eBrVon = eBrVon
			result.eBrBis = eBrBis
			result.eDiVon = eDiVon
			result.eDiBis = eDiBis
			result.eLgVon = eLgVon
			result.eMaxLg = eMaxLg
			result.eBreite = eBreite
			result.eDicke = eDicke
			result.eVerschn = eVerschn
			result.eGeduldVers = eGeduldVers
			result.eLgZugabe = eLgZugabe
			' Char is copied by value. A source holding ChrW(0) gives a clone holding ChrW(0).
			result.sStckPreis = sStckPreis
			' The String assignments copy references to immutable text. Setting result.sKantelNr
			' later rebinds only the clone's field and leaves the source unchanged.
			result.sKantelNr = sKantelNr
			result.sBez = sBez
			result.sKantelAufbau = sKantelAufbau
			result.sProduktGruppe = sProduktGruppe
			result.sLieferant = sLieferant
			result.sDrucktext = sDrucktext
			result.sHolzAusf = sHolzAusf
			result.sHolzArt = sHolzArt
			result.sKantFormA = sKantFormA
			' This is the final member copied. The order does not matter, because no setter reads
			' another field.
			result.sKantFormI = sKantFormI

			' The returned object is independent of the source. For example, setting the clone's
			' iVon to 5 leaves the source's iVon at its old value.
			Return result
		End Function

#End Region

	End Class
End Namespace
