' Holds the parameter and data records used by the construction code: a set of display parameters,
' a record that can round-trip through a byte array, and two records of update and pricing values.
' Each record keeps its state in private fields behind properties. Array properties keep one
' fixed-size array per instance and copy incoming values into it, and several setters reject
' Nothing. The display parameters also track a bounding box of raster points: callers reset it
' with InitMinMaxRaster, widen it with NewXMinMaxRaster and NewYMinMaxRaster, and turn it into a
' clamped scale with GetNormedRasterScale. Every record implements Clone, which copies arrays
' element by element and calls Clone on nested coordinate, text-style and fixed-string objects
' rather than sharing them.
Imports Telbetra.Framework.Licensing
Imports Telbetra.Construction.ConSort
Imports Telbetra.Construction.Text

Imports System.Windows.Forms

Imports System.ServiceModel
Imports Telbetra.Framework.Ipc.Wcf


Namespace Types

#Region "DarstellungsParameter"
   ''' <summary>
   ''' A mutable set of display settings. Apart from the raster box methods, the reset method and
   ''' the array and Nothing checks in a few setters, every property is a direct read or write of
   ''' its field.
   ''' </summary>
   Public NotInheritable Class DarstellungsParameter
      Implements ISimpleCloneable(Of DarstellungsParameter)

#Region "Member"
      ''' <summary>
      ''' Integer raster bounding box, with ax/ay as the minimum corner and ex/ey as the maximum
      ''' corner, kept by InitMinMaxRaster and the NewX/NewYMinMaxRaster methods.
      ''' </summary>
      Private m_tMinmaxRaster As New bildkoord
      Private m_tMinmax As New echtkoord
      Private m_tMinmaxVerm As New echtkoord
      Private m_tMinmaxLupe As New echtkoord
      ''' <summary>
      ''' eSkfaktor starts at 0 and eUserSkfaktor starts at 1.0. ResetAllOhneK3Tec does not change
      ''' either of them.
      ''' </summary>
      Private m_eSkfaktor As Single
      Private m_eUserSkfaktor As Single = 1.0F
      Private m_iLauf As Short
      ''' <summary>
      ''' Starts True, and ResetAllOhneK3Tec sets it back to True rather than False.
      ''' </summary>
      Private m_bLetzterLauf As Boolean = True
      Private m_iFeldIdx As Short
      Private m_iZoom As Short
      ''' <summary>
      ''' Seven entries (indexes 0 to 6). The iNr setter only accepts arrays of exactly this length.
      ''' </summary>
      Private m_iNr(6) As Short
      Private m_iWasZoom3 As Short
      Private m_bPruefeSprosseInnen As Boolean
      Private m_bPruefeSprossenTyp As Boolean
      ''' <summary>
      ''' Starts empty rather than Nothing, and the sZulSprTyp setter rejects Nothing, so readers
      ''' can use it without a null check.
      ''' </summary>
      Private m_sZulSprTyp As String = String.Empty
      Private m_bInnenVermassung As Boolean
      Private m_bOhneVermassung As Boolean
      Private m_bNurGesamtVermassung As Boolean
      Private m_bMinmaxBeiU As Boolean
      Private m_iXnull As Short
      Private m_iYnull As Short
      Private m_iTextBreite As Short
      Private m_iTextHoehe As Short
      Private m_iVermBreite As Short
      Private m_iVermHoehe As Short
      ''' <summary>
      ''' The field default is 0, but the constructor sets it to 2, and ResetAllOhneK3Tec puts it
      ''' back to 0, not 2.
      ''' </summary>
      Private m_iModuloHilfe As Short
      Private m_iScrollHilfe As Short
      Private m_iGruppe As Short
      Private m_iIdxHolzArt As Short

      ''' <summary>
      ''' These three flags and the five text styles below are not cleared by ResetAllOhneK3Tec.
      ''' bK3Tec_DrawTuerblatt starts True and the other two start False.
      ''' </summary>
      Private m_bK3TecDarstellung As Boolean
      Private m_bK3TecX_Nicht_Negieren As Boolean
      Private m_bK3Tec_DrawTuerblatt As Boolean = True
      ''' <summary>
      ''' Each text style starts as its own new instance. The setters below accept Nothing, but
      ''' Clone calls Clone on each style, so all five must be set before cloning.
      ''' </summary>
      Private m_tTextStyleNummern As New DarstParamK3TecTextStyle
      Private m_tTextStyleProfilnamen As New DarstParamK3TecTextStyle
      Private m_tTextStyleMasse As New DarstParamK3TecTextStyle
      Private m_tTextStyleSonstiges As New DarstParamK3TecTextStyle
      Private m_tTextStyleEntwurf As New DarstParamK3TecTextStyle

      ''' <summary>
      ''' The layer names have no initializer, so they stay Nothing until a setter assigns one.
      ''' Clone copies the references, which is enough because strings are immutable.
      ''' </summary>
      Private m_sLayerRahmen As String
      Private m_sLayerFluegel As String
      Private m_sLayerPfostenRiegel As String
      Private m_sLayerSprossen As String
      Private m_sLayerKopplungen As String
      Private m_sLayerBeschlag As String
      Private m_sLayerFuellungen As String
      Private m_sLayerGlasleisten As String
      Private m_sLayerAnbauten As String
      Private m_sLayerNummern As String
      Private m_sLayerBemassungen As String
      Private m_sLayerInfos As String
      Private m_sLayerSonstiges As String
      Private m_sLayerKlickpunkte As String
      Private m_sLayerTuergestaltung As String

      ''' <summary>
      ''' Double sizes exposed as K3TecVermBreite and K3TecVermHoehe. They are stored apart from the
      ''' Short m_iVermBreite and m_iVermHoehe above, and the reset leaves them alone.
      ''' </summary>
      Private m_dVermBreite As Double
      Private m_dVermHoehe As Double

#End Region
#Region "Construction and Destruction"
      ''' <summary>
      ''' Zeroes the seven iNr entries through the shared Initialize helper and sets the starting
      ''' iModuloHilfe of 2. All other fields take their declared defaults.
      ''' </summary>
      Public Sub New()

         Initialize(Of Short)(iNr, 0S)
         iModuloHilfe = 2

      End Sub

      ''' <summary>
      ''' Clears the counters, flags, offsets and text and dimension sizes listed below to zero,
      ''' False or empty, except bLetzterLauf, which goes back to True. It does not touch the four
      ''' coordinate boxes, the two scale factors, the iNr array, the three bK3Tec flags, the five
      ''' text styles, the layer names or the two Double dimension sizes. iModuloHilfe ends at 0
      ''' here, while a new instance starts at 2.
      ''' </summary>
      Public Sub ResetAllOhneK3Tec()

         m_iLauf = 0
         m_bLetzterLauf = True
         m_iFeldIdx = 0
         m_iZoom = 0
         m_iWasZoom3 = 0
         m_bPruefeSprosseInnen = False
         m_bPruefeSprossenTyp = False
         m_sZulSprTyp = String.Empty
         m_bInnenVermassung = False
         m_bOhneVermassung = False
         m_bNurGesamtVermassung = False
         m_bMinmaxBeiU = False
         m_iXnull = 0
         m_iYnull = 0
         m_iTextBreite = 0
         m_iTextHoehe = 0
         m_iVermBreite = 0
         m_iVermHoehe = 0
         m_iModuloHilfe = 0
         m_iScrollHilfe = 0
         m_iGruppe = 0
         m_iIdxHolzArt = 0

      End Sub 'ResetAllOhneK3Tec
#End Region 'Construction and Destruction

#Region "Properties"

      ''' <summary>
      ''' The getter returns the live box, so changes made through it, through InitMinMaxRaster or
      ''' through the NewX/NewY methods are seen by every holder of the reference. The setter
      ''' rejects Nothing and keeps the caller's object itself, not a copy.
      ''' </summary>
      Public Property tMinmaxRaster() As bildkoord
         Get
            Return m_tMinmaxRaster
         End Get
         Set(value As bildkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tMinmaxRaster = value
         End Set
      End Property

      ''' <summary>
      ''' Primes the box for a new collection. The minimum of 1000 and maximum of 0 are inverted, so
      ''' the first X between 0 and 1000 passed to NewXMinMaxRaster becomes both ax and ex, and the
      ''' same holds for Y. Example: after this call, NewXMinMaxRaster(250) gives ax=250 and ex=250,
      ''' and a later NewXMinMaxRaster(400) only raises ex to 400.
      ''' </summary>
      Public Function InitMinMaxRaster() As Boolean

         With m_tMinmaxRaster
            .ax = 1000
            .ay = 1000
            .ex = 0
            .ey = 0
         End With

      End Function

      ''' <summary>
      ''' These four getters read the box corners directly. Straight after InitMinMaxRaster they
      ''' return the sentinels 1000 and 0 until points are added.
      ''' </summary>
      Public Function GetXMinRaster() As Short
         Return m_tMinmaxRaster.ax
      End Function
      Public Function GetYMinRaster() As Short
         Return m_tMinmaxRaster.ay
      End Function
      Public Function GetXMaxRaster() As Short
         Return m_tMinmaxRaster.ex
      End Function
      Public Function GetYMaxRaster() As Short
         Return m_tMinmaxRaster.ey
      End Function

      ''' <summary>
      ''' Widens the X range to include piX. It lowers ax if piX is below it, raises ex if piX is
      ''' above it, and changes nothing for a value already inside. The two checks are independent,
      ''' which is what lets the first value after InitMinMaxRaster set both ends.
      ''' </summary>
      Public Function NewXMinMaxRaster(piX As Short) As Boolean
         Dim bRetVal As Boolean

         If piX < m_tMinmaxRaster.ax Then
            m_tMinmaxRaster.ax = piX
         End If

         If piX > m_tMinmaxRaster.ex Then
            m_tMinmaxRaster.ex = piX
         End If

         Return bRetVal
      End Function
      ''' <summary>
      ''' Same widening as NewXMinMaxRaster, applied to ay and ey.
      ''' </summary>
      Public Function NewYMinMaxRaster(piY As Short) As Boolean
         Dim bRetVal As Boolean

         If piY < m_tMinmaxRaster.ay Then
            m_tMinmaxRaster.ay = piY
         End If

         If piY > m_tMinmaxRaster.ey Then
            m_tMinmaxRaster.ey = piY
         End If

         Return bRetVal
      End Function
      ''' <summary>
      ''' Turns the box size into a scale. Each span is divided by 300; the Y factor is used alone
      ''' when it is larger, and otherwise the average of both is taken. The result is clamped to
      ''' 0.1 through 1.4. Example: an X span of 600 gives 2.0 and a Y span of 300 gives 1.0; Y is
      ''' not larger, so (1.0+2.0)/2 = 1.5, which is clamped to 1.4. With an X span of 60 (0.2) and
      ''' a Y span of 90 (0.3), Y wins and 0.3 is returned.
      ''' </summary>
      Public Function GetNormedRasterScale() As Double
         Dim dXFactor As Double = (m_tMinmaxRaster.ex - m_tMinmaxRaster.ax) / 300.0
         Dim dYFactor As Double = (m_tMinmaxRaster.ey - m_tMinmaxRaster.ay) / 300.0
         Dim dNormFactor As Double

         ' Y is chosen only when it is strictly larger. On a tie, the average equals either
         ' factor, so the result is the same.
         If dYFactor > dXFactor Then
            dNormFactor = dYFactor
         Else
            dNormFactor = (dYFactor + dXFactor) / 2.0
         End If

         ' The clamp also covers a box left untouched after InitMinMaxRaster. Both spans are then
         ' -1000, both factors about -3.33, and the result becomes 0.1.
         If dNormFactor < 0.1 Then
            dNormFactor = 0.1
         ElseIf dNormFactor > 1.4 Then
            dNormFactor = 1.4
         End If

         Return dNormFactor
      End Function
      ''' <summary>
      ''' tMinmax, tMinmaxVerm and tMinmaxLupe follow the same pattern as tMinmaxRaster: the getter
      ''' returns the live reference, and the setter rejects Nothing and makes no copy.
      ''' </summary>
      Public Property tMinmax() As echtkoord
         Get
            Return m_tMinmax
         End Get
         Set(value As echtkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tMinmax = value
         End Set
      End Property

      Public Property tMinmaxVerm() As echtkoord
         Get
            Return m_tMinmaxVerm
         End Get
         Set(value As echtkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tMinmaxVerm = value
         End Set
      End Property

      Public Property tMinmaxLupe() As echtkoord
         Get
            Return m_tMinmaxLupe
         End Get
         Set(value As echtkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tMinmaxLupe = value
         End Set
      End Property

      Public Property eSkfaktor() As Single
         Get
            Return m_eSkfaktor
         End Get
         Set(value As Single)
            m_eSkfaktor = value
         End Set
      End Property

      Public Property eUserSkfaktor() As Single
         Get
            Return m_eUserSkfaktor
         End Get
         Set(value As Single)
            m_eUserSkfaktor = value
         End Set
      End Property

      Public Property iLauf() As Short
         Get
            Return m_iLauf
         End Get
         Set(value As Short)
            m_iLauf = value
         End Set
      End Property

      Public Property bLetzterLauf() As Boolean
         Get
            Return m_bLetzterLauf
         End Get
         Set(value As Boolean)
            m_bLetzterLauf = value
         End Set
      End Property

      Public Property iFeldIdx() As Short
         Get
            Return m_iFeldIdx
         End Get
         Set(value As Short)
            m_iFeldIdx = value
         End Set
      End Property

      Public Property iZoom() As Short
         Get
            Return m_iZoom
         End Get
         Set(value As Short)
            m_iZoom = value
         End Set
      End Property

      ''' <summary>
      ''' The getter hands out the internal array, so callers may change single entries in place.
      ''' The setter needs a non-Nothing array of exactly seven entries and copies them into the
      ''' existing array, so a reference obtained earlier stays valid and sees the new values. A
      ''' shorter or longer array throws ArgumentOutOfRangeException.
      ''' </summary>
      Public Property iNr() As Short()
         Get
            Return m_iNr
         End Get
         Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If (m_iNr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_iNr, value.Length)
         End Set
      End Property

      Public Property iWasZoom3() As Short
         Get
            Return m_iWasZoom3
         End Get
         Set(value As Short)
            m_iWasZoom3 = value
         End Set
      End Property

      Public Property bPruefeSprosseInnen() As Boolean
         Get
            Return m_bPruefeSprosseInnen
         End Get
         Set(value As Boolean)
            m_bPruefeSprosseInnen = value
         End Set
      End Property

      Public Property bPruefeSprossenTyp() As Boolean
         Get
            Return m_bPruefeSprossenTyp
         End Get
         Set(value As Boolean)
            m_bPruefeSprossenTyp = value
         End Set
      End Property

      Public Property sZulSprTyp() As String
         Get
            Return m_sZulSprTyp
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sZulSprTyp = value
         End Set
      End Property

      Public Property bInnenVermassung() As Boolean
         Get
            Return m_bInnenVermassung
         End Get
         Set(value As Boolean)
            m_bInnenVermassung = value
         End Set
      End Property

      Public Property bOhneVermassung() As Boolean
         Get
            Return m_bOhneVermassung
         End Get
         Set(value As Boolean)
            m_bOhneVermassung = value
         End Set
      End Property

      Public Property bNurGesamtVermassung() As Boolean
         Get
            Return m_bNurGesamtVermassung
         End Get
         Set(value As Boolean)
            m_bNurGesamtVermassung = value
         End Set
      End Property

      Public Property bMinmaxBeiU() As Boolean
         Get
            Return m_bMinmaxBeiU
         End Get
         Set(value As Boolean)
            m_bMinmaxBeiU = value
         End Set
      End Property

      Public Property iXnull() As Short
         Get
            Return m_iXnull
         End Get
         Set(value As Short)
            m_iXnull = value
         End Set
      End Property

      Public Property iYnull() As Short
         Get
            Return m_iYnull
         End Get
         Set(value As Short)
            m_iYnull = value
         End Set
      End Property

      Public Property iTextBreite() As Short
         Get
            Return m_iTextBreite
         End Get
         Set(value As Short)
            m_iTextBreite = value
         End Set
      End Property

      Public Property iTextHoehe() As Short
         Get
            Return m_iTextHoehe
         End Get
         Set(value As Short)
            m_iTextHoehe = value
         End Set
      End Property

      Public Property iVermBreite() As Short
         Get
            Return m_iVermBreite
         End Get
         Set(value As Short)
            m_iVermBreite = value
         End Set
      End Property

      Public Property iVermHoehe() As Short
         Get
            Return m_iVermHoehe
         End Get
         Set(value As Short)
            m_iVermHoehe = value
         End Set
      End Property

      ''' <summary>
      ''' Double counterpart of iVermBreite. The two are stored separately, and nothing in this
      ''' class keeps them in step.
      ''' </summary>
      Public Property K3TecVermBreite() As Double
         Get
            Return m_dVermBreite
         End Get
         Set(value As Double)
            m_dVermBreite = value
         End Set
      End Property

      Public Property K3TecVermHoehe() As Double
         Get
            Return m_dVermHoehe
         End Get
         Set(value As Double)
            m_dVermHoehe = value
         End Set
      End Property


      Public Property iModuloHilfe() As Short
         Get
            Return m_iModuloHilfe
         End Get
         Set(value As Short)
            m_iModuloHilfe = value
         End Set
      End Property

      Public Property iScrollHilfe() As Short
         Get
            Return m_iScrollHilfe
         End Get
         Set(value As Short)
            m_iScrollHilfe = value
         End Set
      End Property

      Public Property iGruppe() As Short
         Get
            Return m_iGruppe
         End Get
         Set(value As Short)
            m_iGruppe = value
         End Set
      End Property

      Public Property iIdxHolzArt() As Short
         Get
            Return m_iIdxHolzArt
         End Get
         Set(value As Short)
            m_iIdxHolzArt = value
         End Set
      End Property

      Public Property bK3TecDarstellung() As Boolean
         Get
            Return m_bK3TecDarstellung
         End Get
         Set(value As Boolean)
            m_bK3TecDarstellung = value
         End Set
      End Property

      Public Property bK3TecX_Nicht_Negieren() As Boolean
         Get
            Return m_bK3TecX_Nicht_Negieren
         End Get
         Set(value As Boolean)
            m_bK3TecX_Nicht_Negieren = value
         End Set
      End Property

      Public Property bK3Tec_DrawTuerblatt() As Boolean
         Get
            Return m_bK3Tec_DrawTuerblatt
         End Get
         Set(value As Boolean)
            m_bK3Tec_DrawTuerblatt = value
         End Set
      End Property

      ''' <summary>
      ''' Unlike the coordinate setters, the text-style setters store Nothing without complaint.
      ''' </summary>
      Public Property tTextStyleNummern() As DarstParamK3TecTextStyle
         Get
            Return m_tTextStyleNummern
         End Get
         Set(value As DarstParamK3TecTextStyle)
            m_tTextStyleNummern = value
         End Set
      End Property

      Public Property tTextStyleProfilNamen() As DarstParamK3TecTextStyle
         Get
            Return m_tTextStyleProfilnamen
         End Get
         Set(value As DarstParamK3TecTextStyle)
            m_tTextStyleProfilnamen = value
         End Set
      End Property

      Public Property tTextStyleMasse() As DarstParamK3TecTextStyle
         Get
            Return m_tTextStyleMasse
         End Get
         Set(value As DarstParamK3TecTextStyle)
            m_tTextStyleMasse = value
         End Set
      End Property

      Public Property tTextStyleSonstiges() As DarstParamK3TecTextStyle
         Get
            Return m_tTextStyleSonstiges
         End Get
         Set(value As DarstParamK3TecTextStyle)
            m_tTextStyleSonstiges = value
         End Set
      End Property

      Public Property tTextStyleEntwurf() As DarstParamK3TecTextStyle
         Get
            Return m_tTextStyleEntwurf
         End Get
         Set(value As DarstParamK3TecTextStyle)
            m_tTextStyleEntwurf = value
         End Set
      End Property

      Public Property sLayerRahmen() As String
         Get
            Return m_sLayerRahmen
         End Get
         Set(value As String)
            m_sLayerRahmen = value
         End Set
      End Property

      Public Property sLayerFluegel() As String
         Get
            Return m_sLayerFluegel
         End Get
         Set(value As String)
            m_sLayerFluegel = value
         End Set
      End Property

      Public Property sLayerPfostenRiegel() As String
         Get
            Return m_sLayerPfostenRiegel
         End Get
         Set(value As String)
            m_sLayerPfostenRiegel = value
         End Set
      End Property

      Public Property sLayerSprossen() As String
         Get
            Return m_sLayerSprossen
         End Get
         Set(value As String)
            m_sLayerSprossen = value
         End Set
      End Property

      Public Property sLayerKopplungen() As String
         Get
            Return m_sLayerKopplungen
         End Get
         Set(value As String)
            m_sLayerKopplungen = value
         End Set
      End Property

      Public Property sLayerBeschlag() As String
         Get
            Return m_sLayerBeschlag
         End Get
         Set(value As String)
            m_sLayerBeschlag = value
         End Set
      End Property

      Public Property sLayerFuellungen() As String
         Get
            Return m_sLayerFuellungen
         End Get
         Set(value As String)
            m_sLayerFuellungen = value
         End Set
      End Property

      Public Property sLayerGlasleisten() As String
         Get
            Return m_sLayerGlasleisten
         End Get
         Set(value As String)
            m_sLayerGlasleisten = value
         End Set
      End Property

      Public Property sLayerAnbauten() As String
         Get
            Return m_sLayerAnbauten
         End Get
         Set(value As String)
            m_sLayerAnbauten = value
         End Set
      End Property

      Public Property sLayerNummern() As String
         Get
            Return m_sLayerNummern
         End Get
         Set(value As String)
            m_sLayerNummern = value
         End Set
      End Property

      Public Property sLayerBemassungen() As String
         Get
            Return m_sLayerBemassungen
         End Get
         Set(value As String)
            m_sLayerBemassungen = value
         End Set
      End Property

      Public Property sLayerInfos() As String
         Get
            Return m_sLayerInfos
         End Get
         Set(value As String)
            m_sLayerInfos = value
         End Set
      End Property

      Public Property sLayerSonstiges() As String
         Get
            Return m_sLayerSonstiges
         End Get
         Set(value As String)
            m_sLayerSonstiges = value
         End Set
      End Property

      Public Property sLayerKlickpunkte() As String
         Get
            Return m_sLayerKlickpunkte
         End Get
         Set(value As String)
            m_sLayerKlickpunkte = value
         End Set
      End Property

      Public Property sLayerTuergestaltung() As String
         Get
            Return m_sLayerTuergestaltung
         End Get
         Set(value As String)
            m_sLayerTuergestaltung = value
         End Set
      End Property

#End Region 'Properties

#Region "Clone"

      ''' <summary>
      ''' Builds a fresh instance and copies every field, mostly through the properties, so the
      ''' setter checks apply to the copy too. Coordinate boxes and text styles are cloned, iNr is
      ''' copied element by element into the clone's own array, and strings are shared as
      ''' references.
      ''' </summary>
      Public Function Clone() As DarstellungsParameter Implements ISimpleCloneable(Of DarstellungsParameter).Clone
         Dim tClone As New DarstellungsParameter

         tClone.tMinmaxRaster = Me.tMinmaxRaster.Clone
         tClone.tMinmax = Me.tMinmax.Clone
         tClone.tMinmaxVerm = Me.tMinmaxVerm.Clone
         tClone.tMinmaxLupe = Me.tMinmaxLupe.Clone
         tClone.eSkfaktor = Me.eSkfaktor
         tClone.eUserSkfaktor = Me.eUserSkfaktor
         tClone.iLauf = Me.iLauf
         ' bLetzterLauf is written through its field directly, which has the same effect as using
         ' the property.
         tClone.m_bLetzterLauf = Me.m_bLetzterLauf
         tClone.iFeldIdx = Me.iFeldIdx
         tClone.iZoom = Me.iZoom
         ' Copies into the seven-entry array made by the clone's constructor instead of assigning
         ' the reference, so the two instances never share iNr.
         Array.Copy(Me.iNr, tClone.iNr, Me.iNr.Length)
         tClone.iWasZoom3 = Me.iWasZoom3
         tClone.bPruefeSprosseInnen = Me.bPruefeSprosseInnen
         tClone.bPruefeSprossenTyp = Me.bPruefeSprossenTyp
         tClone.sZulSprTyp = Me.sZulSprTyp
         tClone.bInnenVermassung = Me.bInnenVermassung
         tClone.bOhneVermassung = Me.bOhneVermassung
         tClone.bNurGesamtVermassung = Me.bNurGesamtVermassung
         tClone.bMinmaxBeiU = Me.bMinmaxBeiU
         tClone.iXnull = Me.iXnull
         tClone.iYnull = Me.iYnull
         tClone.iTextBreite = Me.iTextBreite
         tClone.iTextHoehe = Me.iTextHoehe
         tClone.iVermBreite = Me.iVermBreite
         tClone.iVermHoehe = Me.iVermHoehe
         tClone.K3TecVermBreite = Me.K3TecVermBreite
         tClone.K3TecVermHoehe = Me.K3TecVermHoehe
         ' Overwrites the 2 set by the clone's constructor, so the copy carries this instance's
         ' value.
         tClone.iModuloHilfe = Me.iModuloHilfe
         tClone.iScrollHilfe = Me.iScrollHilfe
         tClone.iGruppe = Me.iGruppe
         tClone.iIdxHolzArt = Me.iIdxHolzArt
         tClone.bK3TecDarstellung = Me.bK3TecDarstellung
         tClone.bK3TecX_Nicht_Negieren = Me.bK3TecX_Nicht_Negieren
         tClone.bK3Tec_DrawTuerblatt = Me.bK3Tec_DrawTuerblatt
         ' Throws if any text style is Nothing, because the setters allow that state.
         tClone.tTextStyleNummern = Me.tTextStyleNummern.Clone
         tClone.tTextStyleProfilNamen = Me.tTextStyleProfilNamen.Clone
         tClone.tTextStyleMasse = Me.tTextStyleMasse.Clone
         tClone.tTextStyleSonstiges = Me.tTextStyleSonstiges.Clone
         tClone.tTextStyleEntwurf = Me.tTextStyleEntwurf.Clone
         tClone.sLayerRahmen = Me.sLayerRahmen
         tClone.sLayerFluegel = Me.sLayerFluegel
         tClone.sLayerPfostenRiegel = Me.sLayerPfostenRiegel
         tClone.sLayerSprossen = Me.sLayerSprossen
         tClone.sLayerKopplungen = Me.sLayerKopplungen
         tClone.sLayerBeschlag = Me.sLayerBeschlag
         tClone.sLayerFuellungen = Me.sLayerFuellungen
         tClone.sLayerGlasleisten = Me.sLayerGlasleisten
         tClone.sLayerAnbauten = Me.sLayerAnbauten
         tClone.sLayerNummern = Me.sLayerNummern
         tClone.sLayerBemassungen = Me.sLayerBemassungen
         tClone.sLayerInfos = Me.sLayerInfos
         tClone.sLayerSonstiges = Me.sLayerSonstiges
         tClone.sLayerKlickpunkte = Me.sLayerKlickpunkte
         tClone.sLayerTuergestaltung = Me.sLayerTuergestaltung

         Return tClone
      End Function

#End Region

   End Class 'DarstellungsParameter
#End Region 'DarstellungsParameter

#Region "DatenAufdopplung"

   ''' <summary>
   ''' Small record with a byte form through ITransformable. Serialize writes the six fields in a
   ''' fixed order into a stream sized by SizeOf, and Deserialize, or the byte-array constructor,
   ''' reads them back in that same order.
   ''' </summary>
   Public NotInheritable Class DatenAufdopplung
      Implements ISimpleCloneable(Of DatenAufdopplung), ITransformable

#Region "Member"
      Private m_iUrNr As Short
      Private m_iZwNr As Short
      Private m_lLSPnr As Integer
      Private m_bGedreht As Boolean
      Private m_iSchicht As Short
      Private m_tKoord As New echtkoord

      ''' <summary>
      ''' Layout number reported by Version. Serialize and Deserialize do not write or read it
      ''' themselves.
      ''' </summary>
      Private Const s_Version As Integer = 1
#End Region

#Region "Construction and Destruction"

      Public Sub New()

      End Sub

      ''' <summary>
      ''' Rebuilds an instance from bytes made by Serialize. The array must hold the fields in
      ''' Serialize's order, or the values come out shifted into the wrong fields.
      ''' </summary>
      Public Sub New(transformation As Byte())

         Deserialize(transformation)

      End Sub

#End Region 'Construction and Destruction

#Region "Properties"
      Public Property iUrNr() As Short
         Get
            Return m_iUrNr
         End Get
         Set(value As Short)
            m_iUrNr = value
         End Set
      End Property

      Public Property iZwNr() As Short
         Get
            Return m_iZwNr
         End Get
         Set(value As Short)
            m_iZwNr = value
         End Set
      End Property

      Public Property lLSPnr() As Integer
         Get
            Return m_lLSPnr
         End Get
         Set(value As Integer)
            m_lLSPnr = value
         End Set
      End Property

      Public Property bGedreht() As Boolean
         Get
            Return m_bGedreht
         End Get
         Set(value As Boolean)
            m_bGedreht = value
         End Set
      End Property

      Public Property iSchicht() As Short
         Get
            Return m_iSchicht
         End Get
         Set(value As Short)
            m_iSchicht = value
         End Set
      End Property

      ''' <summary>
      ''' The setter rejects Nothing, and the getter returns the live coordinate object.
      ''' </summary>
      Public Property tKoord() As echtkoord
         Get
            Return m_tKoord
         End Get
         Set(value As echtkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tKoord = value
         End Set
      End Property

#End Region 'Properties

#Region "Clone"

      ''' <summary>
      ''' Property-by-property copy. tKoord is cloned, so the copy has its own coordinate object.
      ''' </summary>
      Public Function Clone() As DatenAufdopplung Implements ISimpleCloneable(Of DatenAufdopplung).Clone
         Return New DatenAufdopplung() With { _
            .iUrNr = Me.iUrNr, _
            .iZwNr = Me.iZwNr, _
            .lLSPnr = Me.lLSPnr, _
            .bGedreht = Me.bGedreht, _
            .iSchicht = Me.iSchicht, _
            .tKoord = Me.tKoord.Clone()}
      End Function

#End Region

#Region "Transformation (ITransformable)"

      ''' <summary>
      ''' Returns the class constant, so every instance reports the same layout number.
      ''' </summary>
      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

      ''' <summary>
      ''' Reads iUrNr, iZwNr, lLSPnr, bGedreht, iSchicht and tKoord in exactly the order Serialize
      ''' writes them. Any change to the field list must be made at the same position here, in
      ''' SizeOf and in Serialize. The Finally flushes and closes the stream even when a read
      ''' throws.
      ''' </summary>
      Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
         Dim oStream As New Telbetra.Framework.IO.ArchiveStream(transformation)

         Try
            Utility.Deserialize(Of Short)(oStream, Me.iUrNr)
            Utility.Deserialize(Of Short)(oStream, Me.iZwNr)
            Utility.Deserialize(Of Integer)(oStream, Me.lLSPnr)
            Utility.Deserialize(oStream, Me.bGedreht)
            Utility.Deserialize(Of Short)(oStream, Me.iSchicht)
            Utility.Deserialize(oStream, Me.tKoord)
         Finally
            oStream.Flush()
            oStream.Close()
         End Try

      End Sub

      ''' <summary>
      ''' Byte count of the serialized form: the sum of each field's size, listed in write order.
      ''' Serialize uses it to size its stream, so it must list the same fields as Serialize.
      ''' </summary>
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         Dim iRetVal As Integer

         iRetVal = 0 + _
            Utility.SizeOf(Of Short)(Me.m_iUrNr) + _
            Utility.SizeOf(Of Short)(Me.m_iZwNr) + _
            Utility.SizeOf(Of Integer)(Me.m_lLSPnr) + _
            Utility.SizeOf(Of Boolean)(Me.m_bGedreht) + _
            Utility.SizeOf(Of Short)(Me.m_iSchicht) + _
            Utility.SizeOf(Me.m_tKoord)

         Return iRetVal
      End Function

      ''' <summary>
      ''' Writes the six fields into a stream preallocated to SizeOf bytes and captures the bytes
      ''' with ToArray before the Finally flushes and closes the stream. If a write throws, the
      ''' exception propagates and no array is returned.
      ''' </summary>
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         Dim bRetVal As Byte() = Nothing

         ' SizeOf is computed once, up front, from the current field values, so it must agree with
         ' what the writes below produce.
         With New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            Try
               .WriteBytes(Utility.Serialize(Of Short)(Me.m_iUrNr))
               .WriteBytes(Utility.Serialize(Of Short)(Me.m_iZwNr))
               .WriteBytes(Utility.Serialize(Of Integer)(Me.m_lLSPnr))
               .WriteBytes(Utility.Serialize(Me.m_bGedreht))
               .WriteBytes(Utility.Serialize(Of Short)(Me.m_iSchicht))
               .WriteBytes(Utility.Serialize(Me.m_tKoord))

               ' This must happen before the Finally block runs, because the stream is closed
               ' there.
               bRetVal = .ToArray
            Finally
               .Flush()
               .Close()
            End Try
         End With

         Return bRetVal
      End Function

#End Region 'ITransformable

   End Class
#End Region 'DatenAufdopplung

#Region "DatenAusbldupdate"
   ''' <summary>
   ''' Record with two fixed-size arrays, eEinstAlu with two entries and ptr with six, both zeroed
   ''' in the constructor. The array setters copy into the existing arrays and require a matching
   ''' length.
   ''' </summary>
   Public NotInheritable Class Datenausbldupdate
      Implements ISimpleCloneable(Of Datenausbldupdate)

#Region "Member"
      Private m_bUpdateDicke As Boolean
      Private m_breite As Single
      Private m_eKorrEinstBes As Single
      Private m_eKorrEinstStd As Single
      Private m_eDicke As Single
      ''' <summary>
      ''' Two entries (indexes 0 and 1).
      ''' </summary>
      Private m_eEinstAlu(1) As Single

      ''' <summary>
      ''' Six entries (indexes 0 to 5).
      ''' </summary>
      Private m_ptr(5) As Short
      ''' <summary>
      ''' The Char fields have no initializer, so they start as the character with code 0.
      ''' </summary>
      Private m_vorrang As Char
      Private m_segm As Short
      Private m_bldrunten As Char
      Private m_fbptr As Short
      Private m_iChange As Short
      Private m_verbpf As Char
      Private m_ebvon As Char
      Private m_ebbis As Char
#End Region 'Member

#Region "Construction and Destruction"

      ''' <summary>
      ''' Zeroes both arrays through the shared Initialize helper before any caller can read them.
      ''' </summary>
      Public Sub New()
         Initialize(Of Single)(Me.eEinstAlu, 0.0F)
         Initialize(Of Short)(Me.ptr, 0I)
      End Sub 'New

#End Region 'Construction and Destruction

#Region "Properties"
      Public Property bUpdateDicke() As Boolean
         Get
            Return m_bUpdateDicke
         End Get
         Set(value As Boolean)
            m_bUpdateDicke = value
         End Set
      End Property

      Public Property breite() As Single
         Get
            Return m_breite
         End Get
         Set(value As Single)
            m_breite = value
         End Set
      End Property

      Public Property eKorrEinstBes() As Single
         Get
            Return m_eKorrEinstBes
         End Get
         Set(value As Single)
            m_eKorrEinstBes = value
         End Set
      End Property

      Public Property eKorrEinstStd() As Single
         Get
            Return m_eKorrEinstStd
         End Get
         Set(value As Single)
            m_eKorrEinstStd = value
         End Set
      End Property

      Public Property eDicke() As Single
         Get
            Return m_eDicke
         End Get
         Set(value As Single)
            m_eDicke = value
         End Set
      End Property

      ''' <summary>
      ''' The setter needs a non-Nothing array of exactly two entries and copies it into the
      ''' existing array. The getter exposes that same array for in-place edits.
      ''' </summary>
      Public Property eEinstAlu() As Single()
         Get
            Return m_eEinstAlu
         End Get
         Set(value As Single())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_eEinstAlu.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_eEinstAlu, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' Same rule as eEinstAlu, but with exactly six entries.
      ''' </summary>
      Public Property ptr() As Short()
         Get
            Return m_ptr
         End Get
         Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_ptr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_ptr, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' The Char properties store any character, including code 0, with no checks.
      ''' </summary>
      Public Property vorrang() As Char
         Get
            Return m_vorrang
         End Get
         Set(value As Char)
            m_vorrang = value
         End Set
      End Property

      Public Property segm() As Short
         Get
            Return m_segm
         End Get
         Set(value As Short)
            m_segm = value
         End Set
      End Property

      Public Property bldrunten() As Char
         Get
            Return m_bldrunten
         End Get
         Set(value As Char)
            m_bldrunten = value
         End Set
      End Property

      Public Property fbptr() As Short
         Get
            Return m_fbptr
         End Get
         Set(value As Short)
            m_fbptr = value
         End Set
      End Property

      Public Property iChange() As Short
         Get
            Return m_iChange
         End Get
         Set(value As Short)
            m_iChange = value
         End Set
      End Property

      Public Property verbpf() As Char
         Get
            Return m_verbpf
         End Get
         Set(value As Char)
            m_verbpf = value
         End Set
      End Property

      Public Property ebvon() As Char
         Get
            Return m_ebvon
         End Get
         Set(value As Char)
            m_ebvon = value
         End Set
      End Property

      Public Property ebbis() As Char
         Get
            Return m_ebbis
         End Get
         Set(value As Char)
            m_ebbis = value
         End Set
      End Property

#End Region 'Properties

#Region "Clone"

      ''' <summary>
      ''' bUpdateDicke is set through its field and the rest through properties. Both arrays are
      ''' copied element by element into the clone's own arrays, so edits to one instance's arrays
      ''' do not reach the other.
      ''' </summary>
      Public Function Clone() As Datenausbldupdate Implements ISimpleCloneable(Of Datenausbldupdate).Clone
         Dim tClone As New Datenausbldupdate

         tClone.m_bUpdateDicke = Me.bUpdateDicke
         tClone.breite = Me.breite
         tClone.eKorrEinstBes = Me.eKorrEinstBes
         tClone.eKorrEinstStd = Me.eKorrEinstStd
         tClone.eDicke = Me.eDicke
         Array.Copy(Me.eEinstAlu, tClone.eEinstAlu, Me.eEinstAlu.Length)

         Array.Copy(Me.ptr, tClone.ptr, Me.ptr.Length)
         tClone.vorrang = Me.vorrang
         tClone.segm = Me.segm
         tClone.bldrunten = Me.bldrunten
         tClone.fbptr = Me.fbptr
         tClone.iChange = Me.iChange
         tClone.verbpf = Me.verbpf
         tClone.ebvon = Me.ebvon
         tClone.ebbis = Me.ebbis

         Return tClone
      End Function

#End Region 'Clone

   End Class 'Datenausbldupdate

#End Region 'DatenAusbldupdate

#Region "DatenAusfuehrung"
   ''' <summary>
   ''' Per-item record made of Single amounts, Short codes, a three-entry iRGB array, three
   ''' fixed-length strings and four ordinary strings that never hold Nothing.
   ''' </summary>
   Public NotInheritable Class DatenAusfuehrung
      Implements ISimpleCloneable(Of DatenAusfuehrung)

#Region "Member"
      Private m_ePreis As Single
      Private m_eRabatt As Single
      Private m_eStange As Single
      Private m_eVerschn As Single
      Private m_iStatus As Short
      Private m_iRabattStufe As Short
      Private m_iVerstTab As Short
      Private m_iDoppelteilNr As Short
      ''' <summary>
      ''' Three entries (indexes 0 to 2). The iRGB setter only accepts arrays of that length.
      ''' </summary>
      Private m_iRGB(2) As Short
      ''' <summary>
      ''' The fixed lengths 5, 10 and 20 are set only here. The setters below rebuild each value
      ''' with the field's current length, so these sizes never change.
      ''' </summary>
      Private m_sVgltab As New Telbetra.Construction.Text.FixedString(5)
      Private m_sNrErg As New Telbetra.Construction.Text.FixedString(10)
      Private m_sEinheit As New Telbetra.Construction.Text.FixedString(20)
      Private m_iEinheitenkode As Short
      ''' <summary>
      ''' These start as empty strings, and their setters reject Nothing.
      ''' </summary>
      Private m_sAusfGrp As String = String.Empty
      Private m_sBestellNr As String = String.Empty
      Private m_sFarbcode As String = String.Empty
      Private m_sRabattGrp As String = String.Empty
#End Region

#Region "Construction and Destruction"

      ''' <summary>
      ''' Zeroes the three iRGB entries so a new instance has defined colour values.
      ''' </summary>
      Public Sub New()

         Initialize(Of Short)(Me.iRGB, 0I)

      End Sub 'New

#End Region 'Construction and Destruction

#Region "Properties"
      Public Property ePreis() As Single
         Get
            Return m_ePreis
         End Get
         Set(value As Single)
            m_ePreis = value
         End Set
      End Property

      Public Property eRabatt() As Single
         Get
            Return m_eRabatt
         End Get
         Set(value As Single)
            m_eRabatt = value
         End Set
      End Property

      Public Property eStange() As Single
         Get
            Return m_eStange
         End Get
         Set(value As Single)
            m_eStange = value
         End Set
      End Property

      Public Property eVerschn() As Single
         Get
            Return m_eVerschn
         End Get
         Set(value As Single)
            m_eVerschn = value
         End Set
      End Property

      Public Property iStatus() As Short
         Get
            Return m_iStatus
         End Get
         Set(value As Short)
            m_iStatus = value
         End Set
      End Property

      Public Property iRabattStufe() As Short
         Get
            Return m_iRabattStufe
         End Get
         Set(value As Short)
            m_iRabattStufe = value
         End Set
      End Property

      Public Property iVerstTab() As Short
         Get
            Return m_iVerstTab
         End Get
         Set(value As Short)
            m_iVerstTab = value
         End Set
      End Property

      Public Property iDoppelteilNr() As Short
         Get
            Return m_iDoppelteilNr
         End Get
         Set(value As Short)
            m_iDoppelteilNr = value
         End Set
      End Property

      Public Property iRGB() As Short()
         Get
            Return m_iRGB
         End Get
         Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iRGB.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_iRGB, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' The setter rejects Nothing and builds a new FixedString from the given value with this
      ''' field's length of 5. The caller's object is not kept, and the length stays 5 whatever the
      ''' value's own length.
      ''' </summary>
      Public Property sVgltab() As Telbetra.Construction.Text.FixedString
         Get
            Return m_sVgltab
         End Get
         Set(value As Telbetra.Construction.Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sVgltab = New Telbetra.Construction.Text.FixedString(m_sVgltab.Length, value)
         End Set
      End Property

      ''' <summary>
      ''' Same rebuild as sVgltab, keeping this field's length of 10.
      ''' </summary>
      Public Property sNrErg() As Telbetra.Construction.Text.FixedString
         Get
            Return m_sNrErg
         End Get
         Set(value As Telbetra.Construction.Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sNrErg = New Telbetra.Construction.Text.FixedString(m_sNrErg.Length, value)
         End Set
      End Property

      ''' <summary>
      ''' Same rebuild as sVgltab, keeping this field's length of 20.
      ''' </summary>
      Public Property sEinheit() As Telbetra.Construction.Text.FixedString
         Get
            Return m_sEinheit
         End Get
         Set(value As Telbetra.Construction.Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sEinheit = New Telbetra.Construction.Text.FixedString(m_sEinheit.Length, value)
         End Set
      End Property

      Public Property iEinheitenkode() As Short
         Get
            Return m_iEinheitenkode
         End Get
         Set(value As Short)
            m_iEinheitenkode = value
         End Set
      End Property

      ''' <summary>
      ''' All four ordinary string setters throw ArgumentNullException for Nothing, which keeps the
      ''' never-Nothing rule set by their empty-string initializers.
      ''' </summary>
      Public Property sAusfGrp() As String
         Get
            Return m_sAusfGrp
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            m_sAusfGrp = value
         End Set
      End Property

      Public Property sBestellNr() As String
         Get
            Return m_sBestellNr
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            m_sBestellNr = value
         End Set
      End Property

      Public Property sFarbcode() As String
         Get
            Return m_sFarbcode
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            m_sFarbcode = value
         End Set
      End Property

      Public Property sRabattGrp() As String
         Get
            Return m_sRabattGrp
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            m_sRabattGrp = value
         End Set
      End Property

#End Region 'Properties

#Region "Clone"

      ''' <summary>
      ''' Builds a new instance and copies every value through the properties, so the length and
      ''' Nothing checks of the setters also guard the copy.
      ''' </summary>
      Public Function Clone() As DatenAusfuehrung Implements ISimpleCloneable(Of DatenAusfuehrung).Clone
         Dim tClone As New DatenAusfuehrung

         tClone.ePreis = Me.ePreis
         tClone.eRabatt = Me.eRabatt
         tClone.eStange = Me.eStange
         tClone.eVerschn = Me.eVerschn
         tClone.iStatus = Me.iStatus
         tClone.iRabattStufe = Me.iRabattStufe
         tClone.iVerstTab = Me.iVerstTab
         tClone.iDoppelteilNr = Me.iDoppelteilNr
         ' Copies into the three-entry array the clone's constructor created, so iRGB is not
         ' shared.
         Array.Copy(Me.iRGB, tClone.iRGB, Me.iRGB.Length)

         ' Clone gives an independent FixedString, and the setter then wraps it again at the fixed
         ' length, so the copy keeps neither the original object nor the intermediate one.
         tClone.sVgltab = Me.sVgltab.Clone
         tClone.sNrErg = Me.sNrErg.Clone
         tClone.sEinheit = Me.sEinheit.Clone
         tClone.iEinheitenkode = Me.iEinheitenkode
         tClone.sAusfGrp = Me.sAusfGrp
         tClone.sBestellNr = Me.sBestellNr
         tClone.sFarbcode = Me.sFarbcode
         tClone.sRabattGrp = Me.sRabattGrp

         Return tClone
      End Function

#End Region 'Clone

   End Class 'DatenAusfuehrung

#End Region

End Namespace
