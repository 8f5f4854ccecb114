Namespace Types
''' <summary>
'''  TAS für Beschichtungen !
''' </summary>
Public NotInheritable Class TASfarbe
	Implements ISimpleCloneable(Of TASfarbe)

#Region " Variable Deklaration "

	Private m_iBeschichtArt As Short
	Private m_iMawiHand As Short
	Private m_bIstSonderPreis As Boolean 'VB6: Byte
	Private m_dSonderPreis As Double
	''' <summary>
	''' Three elements, indexes 0 to 2, allocated here. The constructor, the setter and Clone only
	''' fill this array, so the reference never changes.
	''' </summary>
	Private m_iRGB(0 To 3 - 1) As Short
	Private m_sBeschichter As String = String.Empty
	Private m_sAusfPalette As String = String.Empty
	Private m_sAusfVariante As String = String.Empty
	Private m_sFarbcode As String = String.Empty
	Private m_sAusfText As String = String.Empty
	Private m_sTrennKz As String = String.Empty

#End Region

#Region " Konstruktoren "

	Public Sub New()

		' Field initializers run before this line, so the three-element array already exists when
		' it is handed over.
		Utility.Initialize(Me.iRGB, CShort(0))

	End Sub

#End Region

#Region " Auto-Properties "

	''' <summary>
	'''  Beschichturart
	''' </summary>
	Public Property iBeschichtArt As Short
		Get
			Return Me.m_iBeschichtArt
		End Get
		Set(ByVal value As Short)
			Me.m_iBeschichtArt = value
		End Set
	End Property

	''' <summary>
	'''  digit. Muster (FarbSpectro so viele Proz in int * 10000)
	''' </summary>
	Public Property iMawiHand As Short
		Get
			Return Me.m_iMawiHand
		End Get
		Set(ByVal value As Short)
			Me.m_iMawiHand = value
		End Set
	End Property

	''' <summary>
	'''  true, wenn Sonderpreis für Beschichtung gilt
	''' </summary>
	Public Property bIstSonderPreis As Boolean
		Get
			Return Me.m_bIstSonderPreis
		End Get
		Set(ByVal value As Boolean)
			Me.m_bIstSonderPreis = value
		End Set
	End Property

	''' <summary>
	'''  Preis
	'''	Wenn bIstSonderPreis = true, dann stimmt der dSonderPreis pro lfdm
	''' </summary>
	Public Property dSonderPreis As Double
		Get
			Return Me.m_dSonderPreis
		End Get
		Set(ByVal value As Double)
			Me.m_dSonderPreis = value
		End Set
	End Property

#End Region

#Region " Property Deklaration "

	''' <summary>
	'''  RGB Farbwerte
	'''	Die RGB Farbwerte von 0x0000 bis 0x0100
	'''	0 = 0x0
	'''	1 = 0x100
	'''	2 = 0x200
	''' </summary>
	Public Property iRGB As Short()
		Get
			' Returns the live array. Writing an element through this getter changes the record
			' without going through the setter's checks.
			Return Me.m_iRGB
		End Get
		Set(value As Short())
			If value Is Nothing Then Throw New ArgumentNullException("value")
			' Only an array of exactly three elements is accepted. A shorter or longer one throws
			' instead of resizing the field.
			If Me.m_iRGB.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

			' Copies the values into the existing array, so later changes to the caller's array do
			' not reach this record.
			Array.Copy(value, Me.m_iRGB, value.Length)
		End Set
	End Property

	''' <summary>
	'''  Beschichter Code (GF,DF)
	''' </summary>
	Public Property sBeschichter As String
		Get
			Return Me.m_sBeschichter
		End Get
		Set(ByVal value As String)
			' Rejecting Nothing, together with the String.Empty start value, keeps every string
			' field of this class non-Nothing. An empty string is still accepted.
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sBeschichter = value
		End Set
	End Property

	''' <summary>
	'''  Palette, in der der Farbcode zu finden ist
	''' </summary>
	Public Property sAusfPalette As String
		Get
			Return Me.m_sAusfPalette
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sAusfPalette = value
		End Set
	End Property

	''' <summary>
	'''  Variante des Farbcodes, wenn vorhanden
	''' </summary>
	Public Property sAusfVariante As String
		Get
			Return Me.m_sAusfVariante
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sAusfVariante = value
		End Set
	End Property

	''' <summary>
	'''  FarbCode der Beschichtung
	''' </summary>
	Public Property sFarbcode As String
		Get
			Return Me.m_sFarbcode
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sFarbcode = value
		End Set
	End Property

	Public Property sAusfText As String
		Get
			Return Me.m_sAusfText
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sAusfText = value
		End Set
	End Property

	Public Property sTrennKz As String
		Get
			Return Me.m_sTrennKz
		End Get
		Set(ByVal value As String)
			If value Is Nothing Then Throw New ArgumentNullException("value")
			Me.m_sTrennKz = value
		End Set
	End Property

#End Region

#Region " Implementations "

	''' <summary>
	''' Every assignment goes through a setter. Since no string field can hold Nothing, none of
	''' these setters can throw here.
	''' </summary>
	Public Function Clone() As TASfarbe Implements ISimpleCloneable(Of TASfarbe).Clone
		Dim oTas As New TASfarbe()

		oTas.iBeschichtArt = Me.iBeschichtArt				' Beschichturart
		oTas.iMawiHand = Me.iMawiHand						' digit. Muster (FarbSpectro so viele Proz in int * 10000)
		oTas.bIstSonderPreis = Me.bIstSonderPreis			' true, wenn Sonderpreis für Beschichtung gilt
		oTas.dSonderPreis = Me.dSonderPreis					' Preis
		' The new record already owns its own three-element array. Only the values are copied, so
		' the two RGB arrays stay independent.
		Array.Copy(Me.iRGB, oTas.iRGB, Me.iRGB.Length)		' RGB Farbwerte
		oTas.sBeschichter = Me.sBeschichter					' Beschichter Code (GF,DF)
		oTas.sAusfPalette = Me.sAusfPalette					' Palette, in der der Farbcode zu finden ist
		oTas.sAusfVariante = Me.sAusfVariante				' Variante des Farbcodes, wenn vorhanden
		oTas.sFarbcode = Me.sFarbcode						' FarbCode der Beschichtung
		oTas.sAusfText = Me.sAusfText
		oTas.sTrennKz = Me.sTrennKz

		Return oTas
	End Function

#End Region

End Class
End Namespace
