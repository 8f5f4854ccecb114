Imports Telbetra.Construction.Text
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

 Public NotInheritable Class auswaufrecord

  Implements ISimpleCloneable(Of auswaufrecord)
  Implements ITransformable


#Region "Fields"


  Private m_fertaufpos As New FixedString(12)
  Private m_fertlospos As New FixedString(12)
  Private m_atnr As New FixedString(12)
  Private m_beleglaufnr As Int16
  Private m_posken As Char
  Private m_pos As New FixedString(8)
  Private m_poskey As New FixedString(4)
  Private m_posind As Int16
  Private m_posart As Int16
  Private m_normfenster As Int16
  Private m_stck As Single
  Private m_vonstck As Single
  Private m_bisstck As Single
  Private m_lsbsatzv As Int32
  Private m_lsgsatzv As Int32
  Private m_lsmsatzv As Int32
  Private m_lspsatzv As Int32
  Private m_lsdsatzv As Int32
  Private m_lsssatzv As Int32
  Private m_lsrsatzv As Int32
  Private m_skosatzv As Int32
  Private m_lsksatzv As Int32
  Private m_lkosatzv As Int32
  Private m_onbsatzv As Int32
  Private m_ontsatzv As Int32
  Private m_onasatzv As Int32
  Private m_lzwsatzv As Int32
  Private m_lspsatzArtv As Int32
  Private m_lsszubv As Int32
  Private m_lspsatzPosv As Int32
  Private m_mplsatzv As Int32
  Private m_lsbsatzb As Int32
  Private m_lsgsatzb As Int32
  Private m_lsmsatzb As Int32
  Private m_lspsatzb As Int32
  Private m_lsdsatzb As Int32
  Private m_lsssatzb As Int32
  Private m_lsrsatzb As Int32
  Private m_skosatzb As Int32
  Private m_lsksatzb As Int32
  Private m_lkosatzb As Int32
  Private m_onbsatzb As Int32
  Private m_ontsatzb As Int32
  Private m_onasatzb As Int32
  Private m_lzwsatzb As Int32
  Private m_lspsatzArtb As Int32
  Private m_lsszubb As Int32
  Private m_lspsatzPosb As Int32
  Private m_mplsatzb As Int32
  Private m_profilgruppe As New FixedString(20)
  Private m_glaspreisliste As New FixedString(7)
  Private m_beschlagsgruppe As New FixedString(6)
  Private m_preisbasiszubehoer As Char
  Private m_rahmensystem As New FixedString(20)
  Private m_sDichtSys As New FixedString(20)
  Private m_sDichtSysBez As New FixedString(100)
  Private m_sSerie As New FixedString(20)
  Private m_sVglVar As New FixedString(20)
  Private m_sVstVar As New FixedString(11)
  Private m_ausfuehrung As New FixedStringCollection(8, 4)
  Private m_ausfuehrungtext As New FixedStringCollection(8, 65)
  Private m_glaslieferant As New FixedString(15)
  Private m_glaslieferantnr As New FixedString(2)
  Private m_Lieferant As New FixedString(15)
  Private m_lieferantnr As New FixedString(2)
  Private m_kgpreiskalk As Single
  Private m_materialpreisliste As New FixedString(8)
  Private m_sprvorsatzsystem As New FixedString(11)
  Private m_regenschienefenster As New FixedString(11)
  Private m_regenschienetuer As New FixedString(11)
  Private m_klinkschienerahmen As New FixedString(11)
  Private m_klinkschieneriegel As New FixedString(11)
  Private m_klinkmass(1) As Single
  Private m_klinkschienerahmen2 As New FixedString(11)
  Private m_klinkschieneriegel2 As New FixedString(11)
  Private m_klinkmass2(1) As Single
  Private m_holzart As New FixedString(3)
  Private m_holzarttext As New FixedString(50)
  Private m_rahmensystemalu As New FixedString(20)
  Private m_holzaluausfuehrung As New FixedStringCollection(3, 4)
  Private m_holzaluausfuehrungtext As New FixedStringCollection(3, 65)
  Private m_beschlagspreis As Single
  Private m_glaspreis As Single
  Private m_eingabebreite As Single
  Private m_eingabehoehe As Single
  Private m_zubhoermat As Int16
  Private m_zubehoervk As Int16
  Private m_kleinteilevh As Int16
  Private m_sRollAusfuehrung As New FixedStringCollection(4, 4)
  Private m_sRollAusfuehrungtext As New FixedStringCollection(4, 25)
  Private m_rolladensystem As New FixedString(20)
  Private m_rollanoben As New FixedString(20)
  Private m_rollanunten As New FixedString(20)
  Private m_rollfuehrseitl As Single
  Private m_rolladenmasse(4) As Single
  Private m_rolladenvermassung As Char
  Private m_sKastenSystem As New FixedString(20)
  Private m_sKasten As New FixedString(20)
  Private m_sPanzerSystem As New FixedString(20)
  Private m_sBediensystem As New FixedString(20)
  Private m_sBedienSeite As Char
  Private m_rollfrei As New FixedString(3)
  Private m_iLaufNrStueckvon As Int16
  Private m_iLaufNrStueckbis As Int16
  Private m_iPosfolgeIndex As Int16
  Private m_sVarNr As New FixedStringCollection(2, 11)
  Private m_sSprVarNr As New FixedStringCollection(1, 3)
  Private m_sSprVarText As New FixedStringCollection(1, 30)
  Private m_eGlasGewicht As Single
  Private m_eGlasProduktGewicht As Single
  Private m_eGlasProduktFlaeche As Single
  Private m_eSandwichGewicht As Single
  Private m_eBeschlagGewicht As Single
  Private m_eHolzGewicht As Single
  Private m_eRolladenGewicht As Single
  Private m_eFensterGewicht As Single
  Private m_sFensterTyp As New FixedString(20)
  Private m_sVarNrBez As New FixedStringCollection(2, 30)
  Private m_sAufdProfKunst As New FixedStringCollection(3, 20)
  Private m_eAufdBrHolz(3) As Single
  Private m_sBelegArtKennung As Char
  Private m_eUwWert As Single
  Private m_sBaPosID As New FixedString(25)
  Private m_iOnlineNr As Int16
  Private m_sAusfBld As New FixedStringArray2D(New Framework.Dimension(2), New Framework.Dimension(1), 25)
  Private m_sAusfFlg As New FixedStringArray2D(New Framework.Dimension(2), New Framework.Dimension(1), 25)
  Private m_sAusfSpr As New FixedStringArray2D(New Framework.Dimension(2), New Framework.Dimension(1), 25)
  Private m_sBelegArt As New FixedString(20)
  Private m_iAlternativPos As Int16
  Private m_iPrfAendModusPos As Int16
  Private m_iPrfAendModusGrd As Int16
  Private m_iPrfAendModusRol As Int16
  Private m_sNutFalz As New FixedStringCollection(3, 11)
  Private m_sStdFlgSys As New FixedStringCollection(1, 20)
  Private m_sStdFlgSysAlu As New FixedStringCollection(1, 20)
  Private m_sStandardGlas As New FixedStringCollection(2, 20)
  Private m_sSonderGlas As New FixedStringCollection(1, 20)
  Private m_iRandvbleisteNr As Int16
  Private m_iRandvbleisteFarbNr As Int16
  Private m_sAnstrich As New FixedStringCollection(4, 20)
  Private m_sOberflaeche As New FixedStringCollection(4, 20)
  Private m_sPaletteI As New FixedStringCollection(4, 20)
  Private m_sPaletteA As New FixedStringCollection(4, 20)
  Private m_iAnstrichGrp(4) As Int16
  Private m_iInclAlternativPos As Int16
  Private m_gmxsatzv As Int32
  Private m_gmxsatzb As Int32
  Private m_sGrdSchema As New FixedString(20)
  Private m_sGrdVariante As New FixedString(20)
  Private m_sGrdVarianteU As New FixedString(20)
  Private m_sGrdVarianteRoll As New FixedString(20)
  Private m_sGrdVarianteJ As New FixedString(20)
  Private m_sGrdVarianteF As New FixedString(20)
  Private m_sProfilgruppeU As New FixedString(20)
  Private m_sRolladenVorlage As New FixedString(20)
  Private m_sJalousieVorlage As New FixedString(20)
  Private m_sFliegengitterVorlage As New FixedString(20)
  Private m_sHersteller As New FixedString(15)
  Private m_sRaltonBld As New FixedStringCollection(2, 15)
  Private m_sRaltonFlg As New FixedStringCollection(2, 15)
  Private m_sRaltonSpr As New FixedStringCollection(2, 15)
  Private m_iAusfNrDichtung(2) As Int16
  Private m_sAusfHolz As New FixedStringArray2D(New Framework.Dimension(2), New Framework.Dimension(1), 25)
  Private m_eTechWertg As Single
  Private m_eTechWertLt As Single
  Private m_iBeschichtungsArt(2) As Int16
  Private m_sBeschichterBld As New FixedStringCollection(1, 20)
  Private m_sBeschichterFlg As New FixedStringCollection(1, 20)
  Private m_sBeschichterSpr As New FixedStringCollection(1, 20)
  Private m_sAusfvarianteBld As New FixedStringCollection(1, 20)
  Private m_sAusfvarianteFlg As New FixedStringCollection(1, 20)
  Private m_sAusfvarianteSpr As New FixedStringCollection(1, 20)
  Private m_sFremdAnbauteTypNr As New FixedString(20)
  Private m_sKantelaufbau As New FixedString(20)
  Private m_iIPSChip As Int16
  Private m_sSortKzAnstr As New FixedStringCollection(4, 3)
  Private m_eUwWert2NK As Single
  Private m_sFrei As New FixedString(38)

#End Region

#Region "Constructors/Destructors"

  Public Sub New()
    Initialize(Of Single)(klinkmass, 0.0)
    Initialize(Of Single)(klinkmass2, 0.0)
    Initialize(Of Single)(rolladenmasse, 0.0)
    Initialize(Of Single)(eAufdBrHolz, 0.0)
    Initialize(Of Int16)(iAnstrichGrp, CShort(0))
    Initialize(Of Int16)(iAusfNrDichtung, CShort(0))
    Initialize(Of Int16)(iBeschichtungsArt, CShort(0))
  End Sub

  Public Sub New(ByVal transformation() As Byte)
    Deserialize(transformation)
  End Sub

#End Region

#Region "Properties"

  Public Property fertaufpos As FixedString
    Get
      Return m_fertaufpos
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_fertaufpos = New FixedString(m_fertaufpos.Length, value)
    End Set
  End Property

  Public Property fertlospos As FixedString
    Get
      Return m_fertlospos
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_fertlospos = New FixedString(m_fertlospos.Length, value)
    End Set
  End Property

  Public Property atnr As FixedString
    Get
      Return m_atnr
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_atnr = New FixedString(m_atnr.Length, value)
    End Set
  End Property

  Public Property beleglaufnr As Int16
    Get
      Return m_beleglaufnr
    End Get
    Set(ByVal value As Int16)
      m_beleglaufnr = value
    End Set
  End Property

  Public Property posken As Char
    Get
      Return m_posken
    End Get
    Set(ByVal value As Char)
      m_posken = value
    End Set
  End Property

  Public Property pos As FixedString
    Get
      Return m_pos
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_pos = New FixedString(m_pos.Length, value)
    End Set
  End Property

  Public Property poskey As FixedString
    Get
      Return m_poskey
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_poskey = New FixedString(m_poskey.Length, value)
    End Set
  End Property

  Public Property posind As Int16
    Get
      Return m_posind
    End Get
    Set(ByVal value As Int16)
      m_posind = value
    End Set
  End Property

  Public Property posart As Int16
    Get
      Return m_posart
    End Get
    Set(ByVal value As Int16)
      m_posart = value
    End Set
  End Property

  Public Property normfenster As Int16
    Get
      Return m_normfenster
    End Get
    Set(ByVal value As Int16)
      m_normfenster = value
    End Set
  End Property

  Public Property stck As Single
    Get
      Return m_stck
    End Get
    Set(ByVal value As Single)
      m_stck = value
    End Set
  End Property

  Public Property vonstck As Single
    Get
      Return m_vonstck
    End Get
    Set(ByVal value As Single)
      m_vonstck = value
    End Set
  End Property

  Public Property bisstck As Single
    Get
      Return m_bisstck
    End Get
    Set(ByVal value As Single)
      m_bisstck = value
    End Set
  End Property

  Public Property lsbsatzv As Int32
    Get
      Return m_lsbsatzv
    End Get
    Set(ByVal value As Int32)
      m_lsbsatzv = value
    End Set
  End Property

  Public Property lsgsatzv As Int32
    Get
      Return m_lsgsatzv
    End Get
    Set(ByVal value As Int32)
      m_lsgsatzv = value
    End Set
  End Property

  Public Property lsmsatzv As Int32
    Get
      Return m_lsmsatzv
    End Get
    Set(ByVal value As Int32)
      m_lsmsatzv = value
    End Set
  End Property

  Public Property lspsatzv As Int32
    Get
      Return m_lspsatzv
    End Get
    Set(ByVal value As Int32)
      m_lspsatzv = value
    End Set
  End Property

  Public Property lsdsatzv As Int32
    Get
      Return m_lsdsatzv
    End Get
    Set(ByVal value As Int32)
      m_lsdsatzv = value
    End Set
  End Property

  Public Property lsssatzv As Int32
    Get
      Return m_lsssatzv
    End Get
    Set(ByVal value As Int32)
      m_lsssatzv = value
    End Set
  End Property

  Public Property lsrsatzv As Int32
    Get
      Return m_lsrsatzv
    End Get
    Set(ByVal value As Int32)
      m_lsrsatzv = value
    End Set
  End Property

  Public Property skosatzv As Int32
    Get
      Return m_skosatzv
    End Get
    Set(ByVal value As Int32)
      m_skosatzv = value
    End Set
  End Property

  Public Property lsksatzv As Int32
    Get
      Return m_lsksatzv
    End Get
    Set(ByVal value As Int32)
      m_lsksatzv = value
    End Set
  End Property

  Public Property lkosatzv As Int32
    Get
      Return m_lkosatzv
    End Get
    Set(ByVal value As Int32)
      m_lkosatzv = value
    End Set
  End Property

  Public Property onbsatzv As Int32
    Get
      Return m_onbsatzv
    End Get
    Set(ByVal value As Int32)
      m_onbsatzv = value
    End Set
  End Property

  Public Property ontsatzv As Int32
    Get
      Return m_ontsatzv
    End Get
    Set(ByVal value As Int32)
      m_ontsatzv = value
    End Set
  End Property

  Public Property onasatzv As Int32
    Get
      Return m_onasatzv
    End Get
    Set(ByVal value As Int32)
      m_onasatzv = value
    End Set
  End Property

  Public Property lzwsatzv As Int32
    Get
      Return m_lzwsatzv
    End Get
    Set(ByVal value As Int32)
      m_lzwsatzv = value
    End Set
  End Property

  Public Property lspsatzArtv As Int32
    Get
      Return m_lspsatzArtv
    End Get
    Set(ByVal value As Int32)
      m_lspsatzArtv = value
    End Set
  End Property

  Public Property lsszubv As Int32
    Get
      Return m_lsszubv
    End Get
    Set(ByVal value As Int32)
      m_lsszubv = value
    End Set
  End Property

  Public Property lspsatzPosv As Int32
    Get
      Return m_lspsatzPosv
    End Get
    Set(ByVal value As Int32)
      m_lspsatzPosv = value
    End Set
  End Property

  Public Property mplsatzv As Int32
    Get
      Return m_mplsatzv
    End Get
    Set(ByVal value As Int32)
      m_mplsatzv = value
    End Set
  End Property

  Public Property lsbsatzb As Int32
    Get
      Return m_lsbsatzb
    End Get
    Set(ByVal value As Int32)
      m_lsbsatzb = value
    End Set
  End Property

  Public Property lsgsatzb As Int32
    Get
      Return m_lsgsatzb
    End Get
    Set(ByVal value As Int32)
      m_lsgsatzb = value
    End Set
  End Property

  Public Property lsmsatzb As Int32
    Get
      Return m_lsmsatzb
    End Get
    Set(ByVal value As Int32)
      m_lsmsatzb = value
    End Set
  End Property

  Public Property lspsatzb As Int32
    Get
      Return m_lspsatzb
    End Get
    Set(ByVal value As Int32)
      m_lspsatzb = value
    End Set
  End Property

  Public Property lsdsatzb As Int32
    Get
      Return m_lsdsatzb
    End Get
    Set(ByVal value As Int32)
      m_lsdsatzb = value
    End Set
  End Property

  Public Property lsssatzb As Int32
    Get
      Return m_lsssatzb
    End Get
    Set(ByVal value As Int32)
      m_lsssatzb = value
    End Set
  End Property

  Public Property lsrsatzb As Int32
    Get
      Return m_lsrsatzb
    End Get
    Set(ByVal value As Int32)
      m_lsrsatzb = value
    End Set
  End Property

  Public Property skosatzb As Int32
    Get
      Return m_skosatzb
    End Get
    Set(ByVal value As Int32)
      m_skosatzb = value
    End Set
  End Property

  Public Property lsksatzb As Int32
    Get
      Return m_lsksatzb
    End Get
    Set(ByVal value As Int32)
      m_lsksatzb = value
    End Set
  End Property

  Public Property lkosatzb As Int32
    Get
      Return m_lkosatzb
    End Get
    Set(ByVal value As Int32)
      m_lkosatzb = value
    End Set
  End Property

  Public Property onbsatzb As Int32
    Get
      Return m_onbsatzb
    End Get
    Set(ByVal value As Int32)
      m_onbsatzb = value
    End Set
  End Property

  Public Property ontsatzb As Int32
    Get
      Return m_ontsatzb
    End Get
    Set(ByVal value As Int32)
      m_ontsatzb = value
    End Set
  End Property

  Public Property onasatzb As Int32
    Get
      Return m_onasatzb
    End Get
    Set(ByVal value As Int32)
      m_onasatzb = value
    End Set
  End Property

  Public Property lzwsatzb As Int32
    Get
      Return m_lzwsatzb
    End Get
    Set(ByVal value As Int32)
      m_lzwsatzb = value
    End Set
  End Property

  Public Property lspsatzArtb As Int32
    Get
      Return m_lspsatzArtb
    End Get
    Set(ByVal value As Int32)
      m_lspsatzArtb = value
    End Set
  End Property

  Public Property lsszubb As Int32
    Get
      Return m_lsszubb
    End Get
    Set(ByVal value As Int32)
      m_lsszubb = value
    End Set
  End Property

  Public Property lspsatzPosb As Int32
    Get
      Return m_lspsatzPosb
    End Get
    Set(ByVal value As Int32)
      m_lspsatzPosb = value
    End Set
  End Property

  Public Property mplsatzb As Int32
    Get
      Return m_mplsatzb
    End Get
    Set(ByVal value As Int32)
      m_mplsatzb = value
    End Set
  End Property

  Public Property profilgruppe As FixedString
    Get
      Return m_profilgruppe
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_profilgruppe = New FixedString(m_profilgruppe.Length, value)
    End Set
  End Property

  Public Property glaspreisliste As FixedString
    Get
      Return m_glaspreisliste
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_glaspreisliste = New FixedString(m_glaspreisliste.Length, value)
    End Set
  End Property

  Public Property beschlagsgruppe As FixedString
    Get
      Return m_beschlagsgruppe
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_beschlagsgruppe = New FixedString(m_beschlagsgruppe.Length, value)
    End Set
  End Property

  Public Property preisbasiszubehoer As Char
    Get
      Return m_preisbasiszubehoer
    End Get
    Set(ByVal value As Char)
      m_preisbasiszubehoer = value
    End Set
  End Property

  Public Property rahmensystem As FixedString
    Get
      Return m_rahmensystem
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_rahmensystem = New FixedString(m_rahmensystem.Length, value)
    End Set
  End Property

  Public Property sDichtSys As FixedString
    Get
      Return m_sDichtSys
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sDichtSys = New FixedString(m_sDichtSys.Length, value)
    End Set
  End Property

  Public Property sDichtSysBez As FixedString
    Get
      Return m_sDichtSysBez
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sDichtSysBez = New FixedString(m_sDichtSysBez.Length, value)
    End Set
  End Property

  Public Property sSerie As FixedString
    Get
      Return m_sSerie
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sSerie = New FixedString(m_sSerie.Length, value)
    End Set
  End Property

  Public Property sVglVar As FixedString
    Get
      Return m_sVglVar
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sVglVar = New FixedString(m_sVglVar.Length, value)
    End Set
  End Property

  Public Property sVstVar As FixedString
    Get
      Return m_sVstVar
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sVstVar = New FixedString(m_sVstVar.Length, value)
    End Set
  End Property

  Public Property ausfuehrung As FixedStringCollection
    Get
      Return m_ausfuehrung
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_ausfuehrung = value
    End Set
  End Property

  Public Property ausfuehrungtext As FixedStringCollection
    Get
      Return m_ausfuehrungtext
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_ausfuehrungtext = value
    End Set
  End Property

  Public Property glaslieferant As FixedString
    Get
      Return m_glaslieferant
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_glaslieferant = New FixedString(m_glaslieferant.Length, value)
    End Set
  End Property

  Public Property glaslieferantnr As FixedString
    Get
      Return m_glaslieferantnr
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_glaslieferantnr = New FixedString(m_glaslieferantnr.Length, value)
    End Set
  End Property

  Public Property Lieferant As FixedString
    Get
      Return m_Lieferant
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_Lieferant = New FixedString(m_Lieferant.Length, value)
    End Set
  End Property

  Public Property lieferantnr As FixedString
    Get
      Return m_lieferantnr
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_lieferantnr = New FixedString(m_lieferantnr.Length, value)
    End Set
  End Property

  Public Property kgpreiskalk As Single
    Get
      Return m_kgpreiskalk
    End Get
    Set(ByVal value As Single)
      m_kgpreiskalk = value
    End Set
  End Property

  Public Property materialpreisliste As FixedString
    Get
      Return m_materialpreisliste
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_materialpreisliste = New FixedString(m_materialpreisliste.Length, value)
    End Set
  End Property

  Public Property sprvorsatzsystem As FixedString
    Get
      Return m_sprvorsatzsystem
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sprvorsatzsystem = New FixedString(m_sprvorsatzsystem.Length, value)
    End Set
  End Property

  Public Property regenschienefenster As FixedString
    Get
      Return m_regenschienefenster
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_regenschienefenster = New FixedString(m_regenschienefenster.Length, value)
    End Set
  End Property

  Public Property regenschienetuer As FixedString
    Get
      Return m_regenschienetuer
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_regenschienetuer = New FixedString(m_regenschienetuer.Length, value)
    End Set
  End Property

  Public Property klinkschienerahmen As FixedString
    Get
      Return m_klinkschienerahmen
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_klinkschienerahmen = New FixedString(m_klinkschienerahmen.Length, value)
    End Set
  End Property

  Public Property klinkschieneriegel As FixedString
    Get
      Return m_klinkschieneriegel
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_klinkschieneriegel = New FixedString(m_klinkschieneriegel.Length, value)
    End Set
  End Property

  Public Property klinkmass As Single()
    Get
      Return m_klinkmass
    End Get
    Set(ByVal value As Single())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If m_klinkmass.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, m_klinkmass, value.Length)
    End Set
  End Property

  Public Property klinkschienerahmen2 As FixedString
    Get
      Return m_klinkschienerahmen2
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_klinkschienerahmen2 = New FixedString(m_klinkschienerahmen2.Length, value)
    End Set
  End Property

  Public Property klinkschieneriegel2 As FixedString
    Get
      Return m_klinkschieneriegel2
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_klinkschieneriegel2 = New FixedString(m_klinkschieneriegel2.Length, value)
    End Set
  End Property

  Public Property klinkmass2 As Single()
    Get
      Return m_klinkmass2
    End Get
    Set(ByVal value As Single())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If m_klinkmass2.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, m_klinkmass2, value.Length)
    End Set
  End Property

  Public Property holzart As FixedString
    Get
      Return m_holzart
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_holzart = New FixedString(m_holzart.Length, value)
    End Set
  End Property

  Public Property holzarttext As FixedString
    Get
      Return m_holzarttext
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_holzarttext = New FixedString(m_holzarttext.Length, value)
    End Set
  End Property

  Public Property rahmensystemalu As FixedString
    Get
      Return m_rahmensystemalu
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_rahmensystemalu = New FixedString(m_rahmensystemalu.Length, value)
    End Set
  End Property

  Public Property holzaluausfuehrung As FixedStringCollection
    Get
      Return m_holzaluausfuehrung
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_holzaluausfuehrung = value
    End Set
  End Property

  Public Property holzaluausfuehrungtext As FixedStringCollection
    Get
      Return m_holzaluausfuehrungtext
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_holzaluausfuehrungtext = value
    End Set
  End Property

  Public Property beschlagspreis As Single
    Get
      Return m_beschlagspreis
    End Get
    Set(ByVal value As Single)
      m_beschlagspreis = value
    End Set
  End Property

  Public Property glaspreis As Single
    Get
      Return m_glaspreis
    End Get
    Set(ByVal value As Single)
      m_glaspreis = value
    End Set
  End Property

  Public Property eingabebreite As Single
    Get
      Return m_eingabebreite
    End Get
    Set(ByVal value As Single)
      m_eingabebreite = value
    End Set
  End Property

  Public Property eingabehoehe As Single
    Get
      Return m_eingabehoehe
    End Get
    Set(ByVal value As Single)
      m_eingabehoehe = value
    End Set
  End Property

  Public Property zubhoermat As Int16
    Get
      Return m_zubhoermat
    End Get
    Set(ByVal value As Int16)
      m_zubhoermat = value
    End Set
  End Property

  Public Property zubehoervk As Int16
    Get
      Return m_zubehoervk
    End Get
    Set(ByVal value As Int16)
      m_zubehoervk = value
    End Set
  End Property

  Public Property kleinteilevh As Int16
    Get
      Return m_kleinteilevh
    End Get
    Set(ByVal value As Int16)
      m_kleinteilevh = value
    End Set
  End Property

  Public Property sRollAusfuehrung As FixedStringCollection
    Get
      Return m_sRollAusfuehrung
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sRollAusfuehrung = value
    End Set
  End Property

  Public Property sRollAusfuehrungtext As FixedStringCollection
    Get
      Return m_sRollAusfuehrungtext
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sRollAusfuehrungtext = value
    End Set
  End Property

  Public Property rolladensystem As FixedString
    Get
      Return m_rolladensystem
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_rolladensystem = New FixedString(m_rolladensystem.Length, value)
    End Set
  End Property

  Public Property rollanoben As FixedString
    Get
      Return m_rollanoben
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_rollanoben = New FixedString(m_rollanoben.Length, value)
    End Set
  End Property

  Public Property rollanunten As FixedString
    Get
      Return m_rollanunten
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_rollanunten = New FixedString(m_rollanunten.Length, value)
    End Set
  End Property

  Public Property rollfuehrseitl As Single
    Get
      Return m_rollfuehrseitl
    End Get
    Set(ByVal value As Single)
      m_rollfuehrseitl = value
    End Set
  End Property

  Public Property rolladenmasse As Single()
    Get
      Return m_rolladenmasse
    End Get
    Set(ByVal value As Single())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If m_rolladenmasse.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, m_rolladenmasse, value.Length)
    End Set
  End Property

  Public Property rolladenvermassung As Char
    Get
      Return m_rolladenvermassung
    End Get
    Set(ByVal value As Char)
      m_rolladenvermassung = value
    End Set
  End Property

  Public Property sKastenSystem As FixedString
    Get
      Return m_sKastenSystem
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sKastenSystem = New FixedString(m_sKastenSystem.Length, value)
    End Set
  End Property

  Public Property sKasten As FixedString
    Get
      Return m_sKasten
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sKasten = New FixedString(m_sKasten.Length, value)
    End Set
  End Property

  Public Property sPanzerSystem As FixedString
    Get
      Return m_sPanzerSystem
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sPanzerSystem = New FixedString(m_sPanzerSystem.Length, value)
    End Set
  End Property

  Public Property sBediensystem As FixedString
    Get
      Return m_sBediensystem
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sBediensystem = New FixedString(m_sBediensystem.Length, value)
    End Set
  End Property

  Public Property sBedienSeite As Char
    Get
      Return m_sBedienSeite
    End Get
    Set(ByVal value As Char)
      m_sBedienSeite = value
    End Set
  End Property

  Public Property rollfrei As FixedString
    Get
      Return m_rollfrei
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_rollfrei = New FixedString(m_rollfrei.Length, value)
    End Set
  End Property

  Public Property iLaufNrStueckvon As Int16
    Get
      Return m_iLaufNrStueckvon
    End Get
    Set(ByVal value As Int16)
      m_iLaufNrStueckvon = value
    End Set
  End Property

  Public Property iLaufNrStueckbis As Int16
    Get
      Return m_iLaufNrStueckbis
    End Get
    Set(ByVal value As Int16)
      m_iLaufNrStueckbis = value
    End Set
  End Property

  Public Property iPosfolgeIndex As Int16
    Get
      Return m_iPosfolgeIndex
    End Get
    Set(ByVal value As Int16)
      m_iPosfolgeIndex = value
    End Set
  End Property

  Public Property sVarNr As FixedStringCollection
    Get
      Return m_sVarNr
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sVarNr = value
    End Set
  End Property

  Public Property sSprVarNr As FixedStringCollection
    Get
      Return m_sSprVarNr
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sSprVarNr = value
    End Set
  End Property

  Public Property sSprVarText As FixedStringCollection
    Get
      Return m_sSprVarText
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sSprVarText = value
    End Set
  End Property

  Public Property eGlasGewicht As Single
    Get
      Return m_eGlasGewicht
    End Get
    Set(ByVal value As Single)
      m_eGlasGewicht = value
    End Set
  End Property

  Public Property eGlasProduktGewicht As Single
    Get
      Return m_eGlasProduktGewicht
    End Get
    Set(ByVal value As Single)
      m_eGlasProduktGewicht = value
    End Set
  End Property

  Public Property eGlasProduktFlaeche As Single
    Get
      Return m_eGlasProduktFlaeche
    End Get
    Set(ByVal value As Single)
      m_eGlasProduktFlaeche = value
    End Set
  End Property

  Public Property eSandwichGewicht As Single
    Get
      Return m_eSandwichGewicht
    End Get
    Set(ByVal value As Single)
      m_eSandwichGewicht = value
    End Set
  End Property

  Public Property eBeschlagGewicht As Single
    Get
      Return m_eBeschlagGewicht
    End Get
    Set(ByVal value As Single)
      m_eBeschlagGewicht = value
    End Set
  End Property

  Public Property eHolzGewicht As Single
    Get
      Return m_eHolzGewicht
    End Get
    Set(ByVal value As Single)
      m_eHolzGewicht = value
    End Set
  End Property

  Public Property eRolladenGewicht As Single
    Get
      Return m_eRolladenGewicht
    End Get
    Set(ByVal value As Single)
      m_eRolladenGewicht = value
    End Set
  End Property

  Public Property eFensterGewicht As Single
    Get
      Return m_eFensterGewicht
    End Get
    Set(ByVal value As Single)
      m_eFensterGewicht = value
    End Set
  End Property

  Public Property sFensterTyp As FixedString
    Get
      Return m_sFensterTyp
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sFensterTyp = New FixedString(m_sFensterTyp.Length, value)
    End Set
  End Property

  Public Property sVarNrBez As FixedStringCollection
    Get
      Return m_sVarNrBez
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sVarNrBez = value
    End Set
  End Property

  Public Property sAufdProfKunst As FixedStringCollection
    Get
      Return m_sAufdProfKunst
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sAufdProfKunst = value
    End Set
  End Property

  Public Property eAufdBrHolz As Single()
    Get
      Return m_eAufdBrHolz
    End Get
    Set(ByVal value As Single())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If m_eAufdBrHolz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, m_eAufdBrHolz, value.Length)
    End Set
  End Property

  Public Property sBelegArtKennung As Char
    Get
      Return m_sBelegArtKennung
    End Get
    Set(ByVal value As Char)
      m_sBelegArtKennung = value
    End Set
  End Property

  Public Property eUwWert As Single
    Get
      Return m_eUwWert
    End Get
    Set(ByVal value As Single)
      m_eUwWert = value
    End Set
  End Property

  Public Property sBaPosID As FixedString
    Get
      Return m_sBaPosID
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sBaPosID = New FixedString(m_sBaPosID.Length, value)
    End Set
  End Property

  Public Property iOnlineNr As Int16
    Get
      Return m_iOnlineNr
    End Get
    Set(ByVal value As Int16)
      m_iOnlineNr = value
    End Set
  End Property

  Public Property sAusfBld As FixedStringArray2D
    Get
      Return m_sAusfBld
    End Get
    Private Set(ByVal value As FixedStringArray2D)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sAusfBld = value
    End Set
  End Property

  Public Property sAusfFlg As FixedStringArray2D
    Get
      Return m_sAusfFlg
    End Get
    Private Set(ByVal value As FixedStringArray2D)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sAusfFlg = value
    End Set
  End Property

  Public Property sAusfSpr As FixedStringArray2D
    Get
      Return m_sAusfSpr
    End Get
    Private Set(ByVal value As FixedStringArray2D)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sAusfSpr = value
    End Set
  End Property

  Public Property sBelegArt As FixedString
    Get
      Return m_sBelegArt
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sBelegArt = New FixedString(m_sBelegArt.Length, value)
    End Set
  End Property

  Public Property iAlternativPos As Int16
    Get
      Return m_iAlternativPos
    End Get
    Set(ByVal value As Int16)
      m_iAlternativPos = value
    End Set
  End Property

  Public Property iPrfAendModusPos As Int16
    Get
      Return m_iPrfAendModusPos
    End Get
    Set(ByVal value As Int16)
      m_iPrfAendModusPos = value
    End Set
  End Property

  Public Property iPrfAendModusGrd As Int16
    Get
      Return m_iPrfAendModusGrd
    End Get
    Set(ByVal value As Int16)
      m_iPrfAendModusGrd = value
    End Set
  End Property

  Public Property iPrfAendModusRol As Int16
    Get
      Return m_iPrfAendModusRol
    End Get
    Set(ByVal value As Int16)
      m_iPrfAendModusRol = value
    End Set
  End Property

  Public Property sNutFalz As FixedStringCollection
    Get
      Return m_sNutFalz
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sNutFalz = value
    End Set
  End Property

  Public Property sStdFlgSys As FixedStringCollection
    Get
      Return m_sStdFlgSys
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sStdFlgSys = value
    End Set
  End Property

  Public Property sStdFlgSysAlu As FixedStringCollection
    Get
      Return m_sStdFlgSysAlu
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sStdFlgSysAlu = value
    End Set
  End Property

  Public Property sStandardGlas As FixedStringCollection
    Get
      Return m_sStandardGlas
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sStandardGlas = value
    End Set
  End Property

  Public Property sSonderGlas As FixedStringCollection
    Get
      Return m_sSonderGlas
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sSonderGlas = value
    End Set
  End Property

  Public Property iRandvbleisteNr As Int16
    Get
      Return m_iRandvbleisteNr
    End Get
    Set(ByVal value As Int16)
      m_iRandvbleisteNr = value
    End Set
  End Property

  Public Property iRandvbleisteFarbNr As Int16
    Get
      Return m_iRandvbleisteFarbNr
    End Get
    Set(ByVal value As Int16)
      m_iRandvbleisteFarbNr = value
    End Set
  End Property

  Public Property sAnstrich As FixedStringCollection
    Get
      Return m_sAnstrich
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sAnstrich = value
    End Set
  End Property

  Public Property sOberflaeche As FixedStringCollection
    Get
      Return m_sOberflaeche
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sOberflaeche = value
    End Set
  End Property

  Public Property sPaletteI As FixedStringCollection
    Get
      Return m_sPaletteI
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sPaletteI = value
    End Set
  End Property

  Public Property sPaletteA As FixedStringCollection
    Get
      Return m_sPaletteA
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sPaletteA = value
    End Set
  End Property

  Public Property iAnstrichGrp As Int16()
    Get
      Return m_iAnstrichGrp
    End Get
    Set(ByVal value As Int16())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If m_iAnstrichGrp.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, m_iAnstrichGrp, value.Length)
    End Set
  End Property

  Public Property iInclAlternativPos As Int16
    Get
      Return m_iInclAlternativPos
    End Get
    Set(ByVal value As Int16)
      m_iInclAlternativPos = value
    End Set
  End Property

  Public Property gmxsatzv As Int32
    Get
      Return m_gmxsatzv
    End Get
    Set(ByVal value As Int32)
      m_gmxsatzv = value
    End Set
  End Property

  Public Property gmxsatzb As Int32
    Get
      Return m_gmxsatzb
    End Get
    Set(ByVal value As Int32)
      m_gmxsatzb = value
    End Set
  End Property

  Public Property sGrdSchema As FixedString
    Get
      Return m_sGrdSchema
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sGrdSchema = New FixedString(m_sGrdSchema.Length, value)
    End Set
  End Property

  Public Property sGrdVariante As FixedString
    Get
      Return m_sGrdVariante
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sGrdVariante = New FixedString(m_sGrdVariante.Length, value)
    End Set
  End Property

  Public Property sGrdVarianteU As FixedString
    Get
      Return m_sGrdVarianteU
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sGrdVarianteU = New FixedString(m_sGrdVarianteU.Length, value)
    End Set
  End Property

  Public Property sGrdVarianteRoll As FixedString
    Get
      Return m_sGrdVarianteRoll
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sGrdVarianteRoll = New FixedString(m_sGrdVarianteRoll.Length, value)
    End Set
  End Property

  Public Property sGrdVarianteJ As FixedString
    Get
      Return m_sGrdVarianteJ
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sGrdVarianteJ = New FixedString(m_sGrdVarianteJ.Length, value)
    End Set
  End Property

  Public Property sGrdVarianteF As FixedString
    Get
      Return m_sGrdVarianteF
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sGrdVarianteF = New FixedString(m_sGrdVarianteF.Length, value)
    End Set
  End Property

  Public Property sProfilgruppeU As FixedString
    Get
      Return m_sProfilgruppeU
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sProfilgruppeU = New FixedString(m_sProfilgruppeU.Length, value)
    End Set
  End Property

  Public Property sRolladenVorlage As FixedString
    Get
      Return m_sRolladenVorlage
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sRolladenVorlage = New FixedString(m_sRolladenVorlage.Length, value)
    End Set
  End Property

  Public Property sJalousieVorlage As FixedString
    Get
      Return m_sJalousieVorlage
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sJalousieVorlage = New FixedString(m_sJalousieVorlage.Length, value)
    End Set
  End Property

  Public Property sFliegengitterVorlage As FixedString
    Get
      Return m_sFliegengitterVorlage
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sFliegengitterVorlage = New FixedString(m_sFliegengitterVorlage.Length, value)
    End Set
  End Property

  Public Property sHersteller As FixedString
    Get
      Return m_sHersteller
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sHersteller = New FixedString(m_sHersteller.Length, value)
    End Set
  End Property

  Public Property sRaltonBld As FixedStringCollection
    Get
      Return m_sRaltonBld
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sRaltonBld = value
    End Set
  End Property

  Public Property sRaltonFlg As FixedStringCollection
    Get
      Return m_sRaltonFlg
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sRaltonFlg = value
    End Set
  End Property

  Public Property sRaltonSpr As FixedStringCollection
    Get
      Return m_sRaltonSpr
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sRaltonSpr = value
    End Set
  End Property

  Public Property iAusfNrDichtung As Int16()
    Get
      Return m_iAusfNrDichtung
    End Get
    Set(ByVal value As Int16())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If m_iAusfNrDichtung.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, m_iAusfNrDichtung, value.Length)
    End Set
  End Property

  Public Property sAusfHolz As FixedStringArray2D
    Get
      Return m_sAusfHolz
    End Get
    Private Set(ByVal value As FixedStringArray2D)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sAusfHolz = value
    End Set
  End Property

  Public Property eTechWertg As Single
    Get
      Return m_eTechWertg
    End Get
    Set(ByVal value As Single)
      m_eTechWertg = value
    End Set
  End Property

  Public Property eTechWertLt As Single
    Get
      Return m_eTechWertLt
    End Get
    Set(ByVal value As Single)
      m_eTechWertLt = value
    End Set
  End Property

  Public Property iBeschichtungsArt As Int16()
    Get
      Return m_iBeschichtungsArt
    End Get
    Set(ByVal value As Int16())
      If value Is Nothing Then Throw New ArgumentNullException("value")
      If m_iBeschichtungsArt.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
      Array.Copy(value, m_iBeschichtungsArt, value.Length)
    End Set
  End Property

  Public Property sBeschichterBld As FixedStringCollection
    Get
      Return m_sBeschichterBld
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sBeschichterBld = value
    End Set
  End Property

  Public Property sBeschichterFlg As FixedStringCollection
    Get
      Return m_sBeschichterFlg
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sBeschichterFlg = value
    End Set
  End Property

  Public Property sBeschichterSpr As FixedStringCollection
    Get
      Return m_sBeschichterSpr
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sBeschichterSpr = value
    End Set
  End Property

  Public Property sAusfvarianteBld As FixedStringCollection
    Get
      Return m_sAusfvarianteBld
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sAusfvarianteBld = value
    End Set
  End Property

  Public Property sAusfvarianteFlg As FixedStringCollection
    Get
      Return m_sAusfvarianteFlg
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sAusfvarianteFlg = value
    End Set
  End Property

  Public Property sAusfvarianteSpr As FixedStringCollection
    Get
      Return m_sAusfvarianteSpr
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sAusfvarianteSpr = value
    End Set
  End Property

  Public Property sFremdAnbauteTypNr As FixedString
    Get
      Return m_sFremdAnbauteTypNr
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sFremdAnbauteTypNr = New FixedString(m_sFremdAnbauteTypNr.Length, value)
    End Set
  End Property

  Public Property sKantelaufbau As FixedString
    Get
      Return m_sKantelaufbau
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sKantelaufbau = New FixedString(m_sKantelaufbau.Length, value)
    End Set
  End Property

  Public Property iIPSChip As Int16
    Get
      Return m_iIPSChip
    End Get
    Set(ByVal value As Int16)
      m_iIPSChip = value
    End Set
  End Property

  Public Property sSortKzAnstr As FixedStringCollection
    Get
      Return m_sSortKzAnstr
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sSortKzAnstr = value
    End Set
  End Property

  Public Property eUwWert2NK As Single
    Get
      Return m_eUwWert2NK
    End Get
    Set(ByVal value As Single)
      m_eUwWert2NK = value
    End Set
  End Property

  Public Property sFrei As FixedString
    Get
      Return m_sFrei
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then Throw New ArgumentNullException("value")
      m_sFrei = New FixedString(m_sFrei.Length, value)
    End Set
  End Property

#End Region

#Region "ITransformable"

  Private Const s_Version As Int32 = 1

  Public ReadOnly Property Version As Int32 Implements ITransformable.Version
    Get
      Return s_Version
    End Get
  End Property

  Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
    Dim stream As New ArchiveStream(transformation)
    Try
      Utility.Deserialize(stream, fertaufpos)
      Utility.Deserialize(stream, fertlospos)
      Utility.Deserialize(stream, atnr)
      Utility.Deserialize(stream, beleglaufnr)
      Utility.Deserialize(stream, posken)
      Utility.Deserialize(stream, pos)
      Utility.Deserialize(stream, poskey)
      Utility.Deserialize(stream, posind)
      Utility.Deserialize(stream, posart)
      Utility.Deserialize(stream, normfenster)
      Utility.Deserialize(stream, stck)
      Utility.Deserialize(stream, vonstck)
      Utility.Deserialize(stream, bisstck)
      Utility.Deserialize(stream, lsbsatzv)
      Utility.Deserialize(stream, lsgsatzv)
      Utility.Deserialize(stream, lsmsatzv)
      Utility.Deserialize(stream, lspsatzv)
      Utility.Deserialize(stream, lsdsatzv)
      Utility.Deserialize(stream, lsssatzv)
      Utility.Deserialize(stream, lsrsatzv)
      Utility.Deserialize(stream, skosatzv)
      Utility.Deserialize(stream, lsksatzv)
      Utility.Deserialize(stream, lkosatzv)
      Utility.Deserialize(stream, onbsatzv)
      Utility.Deserialize(stream, ontsatzv)
      Utility.Deserialize(stream, onasatzv)
      Utility.Deserialize(stream, lzwsatzv)
      Utility.Deserialize(stream, lspsatzArtv)
      Utility.Deserialize(stream, lsszubv)
      Utility.Deserialize(stream, lspsatzPosv)
      Utility.Deserialize(stream, mplsatzv)
      Utility.Deserialize(stream, lsbsatzb)
      Utility.Deserialize(stream, lsgsatzb)
      Utility.Deserialize(stream, lsmsatzb)
      Utility.Deserialize(stream, lspsatzb)
      Utility.Deserialize(stream, lsdsatzb)
      Utility.Deserialize(stream, lsssatzb)
      Utility.Deserialize(stream, lsrsatzb)
      Utility.Deserialize(stream, skosatzb)
      Utility.Deserialize(stream, lsksatzb)
      Utility.Deserialize(stream, lkosatzb)
      Utility.Deserialize(stream, onbsatzb)
      Utility.Deserialize(stream, ontsatzb)
      Utility.Deserialize(stream, onasatzb)
      Utility.Deserialize(stream, lzwsatzb)
      Utility.Deserialize(stream, lspsatzArtb)
      Utility.Deserialize(stream, lsszubb)
      Utility.Deserialize(stream, lspsatzPosb)
      Utility.Deserialize(stream, mplsatzb)
      Utility.Deserialize(stream, profilgruppe)
      Utility.Deserialize(stream, glaspreisliste)
      Utility.Deserialize(stream, beschlagsgruppe)
      Utility.Deserialize(stream, preisbasiszubehoer)
      Utility.Deserialize(stream, rahmensystem)
      Utility.Deserialize(stream, sDichtSys)
      Utility.Deserialize(stream, sDichtSysBez)
      Utility.Deserialize(stream, sSerie)
      Utility.Deserialize(stream, sVglVar)
      Utility.Deserialize(stream, sVstVar)
      Utility.Deserialize(stream, ausfuehrung)
      Utility.Deserialize(stream, ausfuehrungtext)
      Utility.Deserialize(stream, glaslieferant)
      Utility.Deserialize(stream, glaslieferantnr)
      Utility.Deserialize(stream, Lieferant)
      Utility.Deserialize(stream, lieferantnr)
      Utility.Deserialize(stream, kgpreiskalk)
      Utility.Deserialize(stream, materialpreisliste)
      Utility.Deserialize(stream, sprvorsatzsystem)
      Utility.Deserialize(stream, regenschienefenster)
      Utility.Deserialize(stream, regenschienetuer)
      Utility.Deserialize(stream, klinkschienerahmen)
      Utility.Deserialize(stream, klinkschieneriegel)
      Utility.Deserialize(stream, klinkmass)
      Utility.Deserialize(stream, klinkschienerahmen2)
      Utility.Deserialize(stream, klinkschieneriegel2)
      Utility.Deserialize(stream, klinkmass2)
      Utility.Deserialize(stream, holzart)
      Utility.Deserialize(stream, holzarttext)
      Utility.Deserialize(stream, rahmensystemalu)
      Utility.Deserialize(stream, holzaluausfuehrung)
      Utility.Deserialize(stream, holzaluausfuehrungtext)
      Utility.Deserialize(stream, beschlagspreis)
      Utility.Deserialize(stream, glaspreis)
      Utility.Deserialize(stream, eingabebreite)
      Utility.Deserialize(stream, eingabehoehe)
      Utility.Deserialize(stream, zubhoermat)
      Utility.Deserialize(stream, zubehoervk)
      Utility.Deserialize(stream, kleinteilevh)
      Utility.Deserialize(stream, sRollAusfuehrung)
      Utility.Deserialize(stream, sRollAusfuehrungtext)
      Utility.Deserialize(stream, rolladensystem)
      Utility.Deserialize(stream, rollanoben)
      Utility.Deserialize(stream, rollanunten)
      Utility.Deserialize(stream, rollfuehrseitl)
      Utility.Deserialize(stream, rolladenmasse)
      Utility.Deserialize(stream, rolladenvermassung)
      Utility.Deserialize(stream, sKastenSystem)
      Utility.Deserialize(stream, sKasten)
      Utility.Deserialize(stream, sPanzerSystem)
      Utility.Deserialize(stream, sBediensystem)
      Utility.Deserialize(stream, sBedienSeite)
      Utility.Deserialize(stream, rollfrei)
      Utility.Deserialize(stream, iLaufNrStueckvon)
      Utility.Deserialize(stream, iLaufNrStueckbis)
      Utility.Deserialize(stream, iPosfolgeIndex)
      Utility.Deserialize(stream, sVarNr)
      Utility.Deserialize(stream, sSprVarNr)
      Utility.Deserialize(stream, sSprVarText)
      Utility.Deserialize(stream, eGlasGewicht)
      Utility.Deserialize(stream, eGlasProduktGewicht)
      Utility.Deserialize(stream, eGlasProduktFlaeche)
      Utility.Deserialize(stream, eSandwichGewicht)
      Utility.Deserialize(stream, eBeschlagGewicht)
      Utility.Deserialize(stream, eHolzGewicht)
      Utility.Deserialize(stream, eRolladenGewicht)
      Utility.Deserialize(stream, eFensterGewicht)
      Utility.Deserialize(stream, sFensterTyp)
      Utility.Deserialize(stream, sVarNrBez)
      Utility.Deserialize(stream, sAufdProfKunst)
      Utility.Deserialize(stream, eAufdBrHolz)
      Utility.Deserialize(stream, sBelegArtKennung)
      Utility.Deserialize(stream, eUwWert)
      Utility.Deserialize(stream, sBaPosID)
      Utility.Deserialize(stream, iOnlineNr)
      Utility.Deserialize(stream, sAusfBld)
      Utility.Deserialize(stream, sAusfFlg)
      Utility.Deserialize(stream, sAusfSpr)
      Utility.Deserialize(stream, sBelegArt)
      Utility.Deserialize(stream, iAlternativPos)
      Utility.Deserialize(stream, iPrfAendModusPos)
      Utility.Deserialize(stream, iPrfAendModusGrd)
      Utility.Deserialize(stream, iPrfAendModusRol)
      Utility.Deserialize(stream, sNutFalz)
      Utility.Deserialize(stream, sStdFlgSys)
      Utility.Deserialize(stream, sStdFlgSysAlu)
      Utility.Deserialize(stream, sStandardGlas)
      Utility.Deserialize(stream, sSonderGlas)
      Utility.Deserialize(stream, iRandvbleisteNr)
      Utility.Deserialize(stream, iRandvbleisteFarbNr)
      Utility.Deserialize(stream, sAnstrich)
      Utility.Deserialize(stream, sOberflaeche)
      Utility.Deserialize(stream, sPaletteI)
      Utility.Deserialize(stream, sPaletteA)
      Utility.Deserialize(stream, iAnstrichGrp)
      Utility.Deserialize(stream, iInclAlternativPos)
      Utility.Deserialize(stream, gmxsatzv)
      Utility.Deserialize(stream, gmxsatzb)
      Utility.Deserialize(stream, m_sGrdSchema)
      Utility.Deserialize(stream, m_sGrdVariante)
      Utility.Deserialize(stream, m_sGrdVarianteU)
      Utility.Deserialize(stream, m_sGrdVarianteRoll)
      Utility.Deserialize(stream, m_sGrdVarianteJ)
      Utility.Deserialize(stream, m_sGrdVarianteF)
      Utility.Deserialize(stream, sProfilgruppeU)
      Utility.Deserialize(stream, m_sRolladenVorlage)
      Utility.Deserialize(stream, m_sJalousieVorlage)
      Utility.Deserialize(stream, m_sFliegengitterVorlage)
      Utility.Deserialize(stream, sHersteller)
      Utility.Deserialize(stream, sRaltonBld)
      Utility.Deserialize(stream, sRaltonFlg)
      Utility.Deserialize(stream, sRaltonSpr)
      Utility.Deserialize(stream, iAusfNrDichtung)
      Utility.Deserialize(stream, sAusfHolz)
      Utility.Deserialize(stream, eTechWertg)
      Utility.Deserialize(stream, eTechWertLt)
      Utility.Deserialize(stream, iBeschichtungsArt)
      Utility.Deserialize(stream, sBeschichterBld)
      Utility.Deserialize(stream, sBeschichterFlg)
      Utility.Deserialize(stream, sBeschichterSpr)
      Utility.Deserialize(stream, sAusfvarianteBld)
      Utility.Deserialize(stream, sAusfvarianteFlg)
      Utility.Deserialize(stream, sAusfvarianteSpr)
      Utility.Deserialize(stream, m_sFremdAnbauteTypNr)
      Utility.Deserialize(stream, m_sKantelaufbau)
      Utility.Deserialize(stream, iIPSChip)
      Utility.Deserialize(stream, sSortKzAnstr)
      Utility.Deserialize(stream, eUwWert2NK)
      Utility.Deserialize(stream, sFrei)
    Finally
      stream.Flush()
      stream.Close()
    End Try
  End Sub

  Public Function Clone() As auswaufrecord Implements ISimpleCloneable(Of auswaufrecord).Clone
    Dim result = New auswaufrecord()
    result.fertaufpos = fertaufpos.Clone()
    result.fertlospos = fertlospos.Clone()
    result.atnr = atnr.Clone()
    result.beleglaufnr = beleglaufnr
    result.posken = posken
    result.pos = pos.Clone()
    result.poskey = poskey.Clone()
    result.posind = posind
    result.posart = posart
    result.normfenster = normfenster
    result.stck = stck
    result.vonstck = vonstck
    result.bisstck = bisstck
    result.lsbsatzv = lsbsatzv
    result.lsgsatzv = lsgsatzv
    result.lsmsatzv = lsmsatzv
    result.lspsatzv = lspsatzv
    result.lsdsatzv = lsdsatzv
    result.lsssatzv = lsssatzv
    result.lsrsatzv = lsrsatzv
    result.skosatzv = skosatzv
    result.lsksatzv = lsksatzv
    result.lkosatzv = lkosatzv
    result.onbsatzv = onbsatzv
    result.ontsatzv = ontsatzv
    result.onasatzv = onasatzv
    result.lzwsatzv = lzwsatzv
    result.lspsatzArtv = lspsatzArtv
    result.lsszubv = lsszubv
    result.lspsatzPosv = lspsatzPosv
    result.mplsatzv = mplsatzv
    result.lsbsatzb = lsbsatzb
    result.lsgsatzb = lsgsatzb
    result.lsmsatzb = lsmsatzb
    result.lspsatzb = lspsatzb
    result.lsdsatzb = lsdsatzb
    result.lsssatzb = lsssatzb
    result.lsrsatzb = lsrsatzb
    result.skosatzb = skosatzb
    result.lsksatzb = lsksatzb
    result.lkosatzb = lkosatzb
    result.onbsatzb = onbsatzb
    result.ontsatzb = ontsatzb
    result.onasatzb = onasatzb
    result.lzwsatzb = lzwsatzb
    result.lspsatzArtb = lspsatzArtb
    result.lsszubb = lsszubb
    result.lspsatzPosb = lspsatzPosb
    result.mplsatzb = mplsatzb
    result.profilgruppe = profilgruppe.Clone()
    result.glaspreisliste = glaspreisliste.Clone()
    result.beschlagsgruppe = beschlagsgruppe.Clone()
    result.preisbasiszubehoer = preisbasiszubehoer
    result.rahmensystem = rahmensystem.Clone()
    result.sDichtSys = sDichtSys.Clone()
    result.sDichtSysBez = sDichtSysBez.Clone()
    result.sSerie = sSerie.Clone()
    result.sVglVar = sVglVar.Clone()
    result.sVstVar = sVstVar.Clone()
    result.ausfuehrung = ausfuehrung.Clone()
    result.ausfuehrungtext = ausfuehrungtext.Clone()
    result.glaslieferant = glaslieferant.Clone()
    result.glaslieferantnr = glaslieferantnr.Clone()
    result.Lieferant = Lieferant.Clone()
    result.lieferantnr = lieferantnr.Clone()
    result.kgpreiskalk = kgpreiskalk
    result.materialpreisliste = materialpreisliste.Clone()
    result.sprvorsatzsystem = sprvorsatzsystem.Clone()
    result.regenschienefenster = regenschienefenster.Clone()
    result.regenschienetuer = regenschienetuer.Clone()
    result.klinkschienerahmen = klinkschienerahmen.Clone()
    result.klinkschieneriegel = klinkschieneriegel.Clone()
    Array.Copy(klinkmass, result.klinkmass, klinkmass.Length)
    result.klinkschienerahmen2 = klinkschienerahmen2.Clone()
    result.klinkschieneriegel2 = klinkschieneriegel2.Clone()
    Array.Copy(klinkmass2, result.klinkmass2, klinkmass2.Length)
    result.holzart = holzart.Clone()
    result.holzarttext = holzarttext.Clone()
    result.rahmensystemalu = rahmensystemalu.Clone()
    result.holzaluausfuehrung = holzaluausfuehrung.Clone()
    result.holzaluausfuehrungtext = holzaluausfuehrungtext.Clone()
    result.beschlagspreis = beschlagspreis
    result.glaspreis = glaspreis
    result.eingabebreite = eingabebreite
    result.eingabehoehe = eingabehoehe
    result.zubhoermat = zubhoermat
    result.zubehoervk = zubehoervk
    result.kleinteilevh = kleinteilevh
    result.sRollAusfuehrung = sRollAusfuehrung.Clone()
    result.sRollAusfuehrungtext = sRollAusfuehrungtext.Clone()
    result.rolladensystem = rolladensystem.Clone()
    result.rollanoben = rollanoben.Clone()
    result.rollanunten = rollanunten.Clone()
    result.rollfuehrseitl = rollfuehrseitl
    Array.Copy(rolladenmasse, result.rolladenmasse, rolladenmasse.Length)
    result.rolladenvermassung = rolladenvermassung
    result.sKastenSystem = sKastenSystem.Clone()
    result.sKasten = sKasten.Clone()
    result.sPanzerSystem = sPanzerSystem.Clone()
    result.sBediensystem = sBediensystem.Clone()
    result.sBedienSeite = sBedienSeite
    result.rollfrei = rollfrei.Clone()
    result.iLaufNrStueckvon = iLaufNrStueckvon
    result.iLaufNrStueckbis = iLaufNrStueckbis
    result.iPosfolgeIndex = iPosfolgeIndex
    result.sVarNr = sVarNr.Clone()
    result.sSprVarNr = sSprVarNr.Clone()
    result.sSprVarText = sSprVarText.Clone()
    result.eGlasGewicht = eGlasGewicht
    result.eGlasProduktGewicht = eGlasProduktGewicht
    result.eGlasProduktFlaeche = eGlasProduktFlaeche
    result.eSandwichGewicht = eSandwichGewicht
    result.eBeschlagGewicht = eBeschlagGewicht
    result.eHolzGewicht = eHolzGewicht
    result.eRolladenGewicht = eRolladenGewicht
    result.eFensterGewicht = eFensterGewicht
    result.sFensterTyp = sFensterTyp.Clone()
    result.sVarNrBez = sVarNrBez.Clone()
    result.sAufdProfKunst = sAufdProfKunst.Clone()
    Array.Copy(eAufdBrHolz, result.eAufdBrHolz, eAufdBrHolz.Length)
    result.sBelegArtKennung = sBelegArtKennung
    result.eUwWert = eUwWert
    result.sBaPosID = sBaPosID.Clone()
    result.iOnlineNr = iOnlineNr
    result.sAusfBld = sAusfBld.Clone()
    result.sAusfFlg = sAusfFlg.Clone()
    result.sAusfSpr = sAusfSpr.Clone()
    result.sBelegArt = sBelegArt.Clone()
    result.iAlternativPos = iAlternativPos
    result.iPrfAendModusPos = iPrfAendModusPos
    result.iPrfAendModusGrd = iPrfAendModusGrd
    result.iPrfAendModusRol = iPrfAendModusRol
    result.sNutFalz = sNutFalz.Clone()
    result.sStdFlgSys = sStdFlgSys.Clone()
    result.sStdFlgSysAlu = sStdFlgSysAlu.Clone()
    result.sStandardGlas = sStandardGlas.Clone()
    result.sSonderGlas = sSonderGlas.Clone()
    result.iRandvbleisteNr = iRandvbleisteNr
    result.iRandvbleisteFarbNr = iRandvbleisteFarbNr
    result.sAnstrich = sAnstrich.Clone()
    result.sOberflaeche = sOberflaeche.Clone()
    result.sPaletteI = sPaletteI.Clone()
    result.sPaletteA = sPaletteA.Clone()
    Array.Copy(iAnstrichGrp, result.iAnstrichGrp, iAnstrichGrp.Length)
    result.iInclAlternativPos = iInclAlternativPos
    result.gmxsatzv = gmxsatzv
    result.gmxsatzb = gmxsatzb
    result.sGrdSchema = sGrdSchema.Clone()
    result.sGrdVariante = sGrdVariante.Clone()
    result.sGrdVarianteU = sGrdVarianteU.Clone()
    result.sGrdVarianteRoll = sGrdVarianteRoll.Clone()
    result.sGrdVarianteJ = sGrdVarianteJ.Clone()
    result.sGrdVarianteF = sGrdVarianteF.Clone()
    result.sProfilgruppeU = sProfilgruppeU.Clone()
    result.sRolladenVorlage = sRolladenVorlage.Clone()
    result.sJalousieVorlage = sJalousieVorlage.Clone()
    result.sFliegengitterVorlage = sFliegengitterVorlage.Clone()
    result.sHersteller = sHersteller.Clone()
    result.sRaltonBld = sRaltonBld.Clone()
    result.sRaltonFlg = sRaltonFlg.Clone()
    result.sRaltonSpr = sRaltonSpr.Clone()
    Array.Copy(iAusfNrDichtung, result.iAusfNrDichtung, iAusfNrDichtung.Length)
    result.sAusfHolz = sAusfHolz.Clone()
    result.eTechWertg = eTechWertg
    result.eTechWertLt = eTechWertLt
    Array.Copy(iBeschichtungsArt, result.iBeschichtungsArt, iBeschichtungsArt.Length)
    result.sBeschichterBld = sBeschichterBld.Clone()
    result.sBeschichterFlg = sBeschichterFlg.Clone()
    result.sBeschichterSpr = sBeschichterSpr.Clone()
    result.sAusfvarianteBld = sAusfvarianteBld.Clone()
    result.sAusfvarianteFlg = sAusfvarianteFlg.Clone()
    result.sAusfvarianteSpr = sAusfvarianteSpr.Clone()
    result.sFremdAnbauteTypNr = sFremdAnbauteTypNr.Clone()
    result.sKantelaufbau = sKantelaufbau.Clone()
    result.iIPSChip = iIPSChip
    result.sSortKzAnstr = sSortKzAnstr.Clone()
    result.eUwWert2NK = eUwWert2NK
    result.sFrei = sFrei.Clone()
    Return result
  End Function

  Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
    Return 0 + _
      Utility.SizeOf(fertaufpos) + _
      Utility.SizeOf(fertlospos) + _
      Utility.SizeOf(atnr) + _
      Utility.SizeOf(beleglaufnr) + _
      Utility.SizeOf(posken) + _
      Utility.SizeOf(pos) + _
      Utility.SizeOf(poskey) + _
      Utility.SizeOf(posind) + _
      Utility.SizeOf(posart) + _
      Utility.SizeOf(normfenster) + _
      Utility.SizeOf(stck) + _
      Utility.SizeOf(vonstck) + _
      Utility.SizeOf(bisstck) + _
      Utility.SizeOf(lsbsatzv) + _
      Utility.SizeOf(lsgsatzv) + _
      Utility.SizeOf(lsmsatzv) + _
      Utility.SizeOf(lspsatzv) + _
      Utility.SizeOf(lsdsatzv) + _
      Utility.SizeOf(lsssatzv) + _
      Utility.SizeOf(lsrsatzv) + _
      Utility.SizeOf(skosatzv) + _
      Utility.SizeOf(lsksatzv) + _
      Utility.SizeOf(lkosatzv) + _
      Utility.SizeOf(onbsatzv) + _
      Utility.SizeOf(ontsatzv) + _
      Utility.SizeOf(onasatzv) + _
      Utility.SizeOf(lzwsatzv) + _
      Utility.SizeOf(lspsatzArtv) + _
      Utility.SizeOf(lsszubv) + _
      Utility.SizeOf(mplsatzv) + _
      Utility.SizeOf(lsbsatzb) + _
      Utility.SizeOf(lsgsatzb) + _
      Utility.SizeOf(lsmsatzb) + _
      Utility.SizeOf(lspsatzb) + _
      Utility.SizeOf(lsdsatzb) + _
      Utility.SizeOf(lsssatzb) + _
      Utility.SizeOf(lsrsatzb) + _
      Utility.SizeOf(skosatzb) + _
      Utility.SizeOf(lsksatzb) + _
      Utility.SizeOf(lkosatzb) + _
      Utility.SizeOf(onbsatzb) + _
      Utility.SizeOf(ontsatzb) + _
      Utility.SizeOf(onasatzb) + _
      Utility.SizeOf(lzwsatzb) + _
      Utility.SizeOf(lspsatzArtb) + _
      Utility.SizeOf(lsszubb) + _
      Utility.SizeOf(mplsatzb) + _
      Utility.SizeOf(profilgruppe) + _
      Utility.SizeOf(glaspreisliste) + _
      Utility.SizeOf(beschlagsgruppe) + _
      Utility.SizeOf(preisbasiszubehoer) + _
      Utility.SizeOf(rahmensystem) + _
      Utility.SizeOf(sDichtSys) + _
      Utility.SizeOf(sDichtSysBez) + _
      Utility.SizeOf(sSerie) + _
      Utility.SizeOf(sVglVar) + _
      Utility.SizeOf(sVstVar) + _
      Utility.SizeOf(ausfuehrung) + _
      Utility.SizeOf(ausfuehrungtext) + _
      Utility.SizeOf(glaslieferant) + _
      Utility.SizeOf(glaslieferantnr) + _
      Utility.SizeOf(Lieferant) + _
      Utility.SizeOf(lieferantnr) + _
      Utility.SizeOf(kgpreiskalk) + _
      Utility.SizeOf(materialpreisliste) + _
      Utility.SizeOf(sprvorsatzsystem) + _
      Utility.SizeOf(regenschienefenster) + _
      Utility.SizeOf(regenschienetuer) + _
      Utility.SizeOf(klinkschienerahmen) + _
      Utility.SizeOf(klinkschieneriegel) + _
      Utility.SizeOf(klinkmass) + _
      Utility.SizeOf(klinkschienerahmen2) + _
      Utility.SizeOf(klinkschieneriegel2) + _
      Utility.SizeOf(klinkmass2) + _
      Utility.SizeOf(holzart) + _
      Utility.SizeOf(holzarttext) + _
      Utility.SizeOf(rahmensystemalu) + _
      Utility.SizeOf(holzaluausfuehrung) + _
      Utility.SizeOf(holzaluausfuehrungtext) + _
      Utility.SizeOf(beschlagspreis) + _
      Utility.SizeOf(glaspreis) + _
      Utility.SizeOf(eingabebreite) + _
      Utility.SizeOf(eingabehoehe) + _
      Utility.SizeOf(zubhoermat) + _
      Utility.SizeOf(zubehoervk) + _
      Utility.SizeOf(kleinteilevh) + _
      Utility.SizeOf(sRollAusfuehrung) + _
      Utility.SizeOf(sRollAusfuehrungtext) + _
      Utility.SizeOf(rolladensystem) + _
      Utility.SizeOf(rollanoben) + _
      Utility.SizeOf(rollanunten) + _
      Utility.SizeOf(rollfuehrseitl) + _
      Utility.SizeOf(rolladenmasse) + _
      Utility.SizeOf(rolladenvermassung) + _
      Utility.SizeOf(sKastenSystem) + _
      Utility.SizeOf(sKasten) + _
      Utility.SizeOf(sPanzerSystem) + _
      Utility.SizeOf(sBediensystem) + _
      Utility.SizeOf(sBedienSeite) + _
      Utility.SizeOf(rollfrei) + _
      Utility.SizeOf(iLaufNrStueckvon) + _
      Utility.SizeOf(iLaufNrStueckbis) + _
      Utility.SizeOf(iPosfolgeIndex) + _
      Utility.SizeOf(sVarNr) + _
      Utility.SizeOf(sSprVarNr) + _
      Utility.SizeOf(sSprVarText) + _
      Utility.SizeOf(eGlasGewicht) + _
      Utility.SizeOf(eGlasProduktGewicht) + _
      Utility.SizeOf(eGlasProduktFlaeche) + _
      Utility.SizeOf(eSandwichGewicht) + _
      Utility.SizeOf(eBeschlagGewicht) + _
      Utility.SizeOf(eHolzGewicht) + _
      Utility.SizeOf(eRolladenGewicht) + _
      Utility.SizeOf(eFensterGewicht) + _
      Utility.SizeOf(sFensterTyp) + _
      Utility.SizeOf(sVarNrBez) + _
      Utility.SizeOf(sAufdProfKunst) + _
      Utility.SizeOf(eAufdBrHolz) + _
      Utility.SizeOf(lspsatzPosv) + _
      Utility.SizeOf(lspsatzPosb) + _
      Utility.SizeOf(sBelegArtKennung) + _
      Utility.SizeOf(eUwWert) + _
      Utility.SizeOf(sBaPosID) + _
      Utility.SizeOf(iOnlineNr) + _
      Utility.SizeOf(sAusfBld) + _
      Utility.SizeOf(sAusfFlg) + _
      Utility.SizeOf(sAusfSpr) + _
      Utility.SizeOf(sBelegArt) + _
      Utility.SizeOf(iAlternativPos) + _
      Utility.SizeOf(iPrfAendModusPos) + _
      Utility.SizeOf(iPrfAendModusGrd) + _
      Utility.SizeOf(iPrfAendModusRol) + _
      Utility.SizeOf(sNutFalz) + _
      Utility.SizeOf(sStdFlgSys) + _
      Utility.SizeOf(sStdFlgSysAlu) + _
      Utility.SizeOf(sStandardGlas) + _
      Utility.SizeOf(sSonderGlas) + _
      Utility.SizeOf(iRandvbleisteNr) + _
      Utility.SizeOf(iRandvbleisteFarbNr) + _
      Utility.SizeOf(sAnstrich) + _
      Utility.SizeOf(sOberflaeche) + _
      Utility.SizeOf(sPaletteI) + _
      Utility.SizeOf(sPaletteA) + _
      Utility.SizeOf(iAnstrichGrp) + _
      Utility.SizeOf(iInclAlternativPos) + _
      Utility.SizeOf(gmxsatzv) + _
      Utility.SizeOf(gmxsatzb) + _
      Utility.SizeOf(m_sGrdSchema) + _
      Utility.SizeOf(m_sGrdVariante) + _
      Utility.SizeOf(m_sGrdVarianteU) + _
      Utility.SizeOf(m_sGrdVarianteRoll) + _
      Utility.SizeOf(m_sGrdVarianteJ) + _
      Utility.SizeOf(m_sGrdVarianteF) + _
      Utility.SizeOf(sProfilgruppeU) + _
      Utility.SizeOf(m_sRolladenVorlage) + _
      Utility.SizeOf(m_sJalousieVorlage) + _
      Utility.SizeOf(m_sFliegengitterVorlage) + _
      Utility.SizeOf(sHersteller) + _
      Utility.SizeOf(sRaltonBld) + _
      Utility.SizeOf(sRaltonFlg) + _
      Utility.SizeOf(sRaltonSpr) + _
      Utility.SizeOf(iAusfNrDichtung) + _
      Utility.SizeOf(sAusfHolz) + _
      Utility.SizeOf(eTechWertg) + _
      Utility.SizeOf(eTechWertLt) + _
      Utility.SizeOf(iBeschichtungsArt) + _
      Utility.SizeOf(sBeschichterBld) + _
      Utility.SizeOf(sBeschichterFlg) + _
      Utility.SizeOf(sBeschichterSpr) + _
      Utility.SizeOf(sAusfvarianteBld) + _
      Utility.SizeOf(sAusfvarianteFlg) + _
      Utility.SizeOf(sAusfvarianteSpr) + _
      Utility.SizeOf(m_sFremdAnbauteTypNr) + _
      Utility.SizeOf(m_sKantelaufbau) + _
      Utility.SizeOf(iIPSChip) + _
      Utility.SizeOf(sSortKzAnstr) + _
      Utility.SizeOf(eUwWert2NK) + _
      Utility.SizeOf(sFrei)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    Dim stream As New ArchiveStream(SizeOf())
    Try
      stream.WriteBytes(Utility.Serialize(fertaufpos))
      stream.WriteBytes(Utility.Serialize(fertlospos))
      stream.WriteBytes(Utility.Serialize(atnr))
      stream.WriteBytes(Utility.Serialize(beleglaufnr))
      stream.WriteBytes(Utility.Serialize(posken))
      stream.WriteBytes(Utility.Serialize(pos))
      stream.WriteBytes(Utility.Serialize(poskey))
      stream.WriteBytes(Utility.Serialize(posind))
      stream.WriteBytes(Utility.Serialize(posart))
      stream.WriteBytes(Utility.Serialize(normfenster))
      stream.WriteBytes(Utility.Serialize(stck))
      stream.WriteBytes(Utility.Serialize(vonstck))
      stream.WriteBytes(Utility.Serialize(bisstck))
      stream.WriteBytes(Utility.Serialize(lsbsatzv))
      stream.WriteBytes(Utility.Serialize(lsgsatzv))
      stream.WriteBytes(Utility.Serialize(lsmsatzv))
      stream.WriteBytes(Utility.Serialize(lspsatzv))
      stream.WriteBytes(Utility.Serialize(lsdsatzv))
      stream.WriteBytes(Utility.Serialize(lsssatzv))
      stream.WriteBytes(Utility.Serialize(lsrsatzv))
      stream.WriteBytes(Utility.Serialize(skosatzv))
      stream.WriteBytes(Utility.Serialize(lsksatzv))
      stream.WriteBytes(Utility.Serialize(lkosatzv))
      stream.WriteBytes(Utility.Serialize(onbsatzv))
      stream.WriteBytes(Utility.Serialize(ontsatzv))
      stream.WriteBytes(Utility.Serialize(onasatzv))
      stream.WriteBytes(Utility.Serialize(lzwsatzv))
      stream.WriteBytes(Utility.Serialize(lspsatzArtv))
      stream.WriteBytes(Utility.Serialize(lsszubv))
      stream.WriteBytes(Utility.Serialize(lspsatzPosv))
      stream.WriteBytes(Utility.Serialize(mplsatzv))
      stream.WriteBytes(Utility.Serialize(lsbsatzb))
      stream.WriteBytes(Utility.Serialize(lsgsatzb))
      stream.WriteBytes(Utility.Serialize(lsmsatzb))
      stream.WriteBytes(Utility.Serialize(lspsatzb))
      stream.WriteBytes(Utility.Serialize(lsdsatzb))
      stream.WriteBytes(Utility.Serialize(lsssatzb))
      stream.WriteBytes(Utility.Serialize(lsrsatzb))
      stream.WriteBytes(Utility.Serialize(skosatzb))
      stream.WriteBytes(Utility.Serialize(lsksatzb))
      stream.WriteBytes(Utility.Serialize(lkosatzb))
      stream.WriteBytes(Utility.Serialize(onbsatzb))
      stream.WriteBytes(Utility.Serialize(ontsatzb))
      stream.WriteBytes(Utility.Serialize(onasatzb))
      stream.WriteBytes(Utility.Serialize(lzwsatzb))
      stream.WriteBytes(Utility.Serialize(lspsatzArtb))
      stream.WriteBytes(Utility.Serialize(lsszubb))
      stream.WriteBytes(Utility.Serialize(lspsatzPosb))
      stream.WriteBytes(Utility.Serialize(mplsatzb))
      stream.WriteBytes(Utility.Serialize(profilgruppe))
      stream.WriteBytes(Utility.Serialize(glaspreisliste))
      stream.WriteBytes(Utility.Serialize(beschlagsgruppe))
      stream.WriteBytes(Utility.Serialize(preisbasiszubehoer))
      stream.WriteBytes(Utility.Serialize(rahmensystem))
      stream.WriteBytes(Utility.Serialize(sDichtSys))
      stream.WriteBytes(Utility.Serialize(sDichtSysBez))
      stream.WriteBytes(Utility.Serialize(sSerie))
      stream.WriteBytes(Utility.Serialize(sVglVar))
      stream.WriteBytes(Utility.Serialize(sVstVar))
      stream.WriteBytes(Utility.Serialize(ausfuehrung))
      stream.WriteBytes(Utility.Serialize(ausfuehrungtext))
      stream.WriteBytes(Utility.Serialize(glaslieferant))
      stream.WriteBytes(Utility.Serialize(glaslieferantnr))
      stream.WriteBytes(Utility.Serialize(Lieferant))
      stream.WriteBytes(Utility.Serialize(lieferantnr))
      stream.WriteBytes(Utility.Serialize(kgpreiskalk))
      stream.WriteBytes(Utility.Serialize(materialpreisliste))
      stream.WriteBytes(Utility.Serialize(sprvorsatzsystem))
      stream.WriteBytes(Utility.Serialize(regenschienefenster))
      stream.WriteBytes(Utility.Serialize(regenschienetuer))
      stream.WriteBytes(Utility.Serialize(klinkschienerahmen))
      stream.WriteBytes(Utility.Serialize(klinkschieneriegel))
      stream.WriteBytes(Utility.Serialize(klinkmass))
      stream.WriteBytes(Utility.Serialize(klinkschienerahmen2))
      stream.WriteBytes(Utility.Serialize(klinkschieneriegel2))
      stream.WriteBytes(Utility.Serialize(klinkmass2))
      stream.WriteBytes(Utility.Serialize(holzart))
      stream.WriteBytes(Utility.Serialize(holzarttext))
      stream.WriteBytes(Utility.Serialize(rahmensystemalu))
      stream.WriteBytes(Utility.Serialize(holzaluausfuehrung))
      stream.WriteBytes(Utility.Serialize(holzaluausfuehrungtext))
      stream.WriteBytes(Utility.Serialize(beschlagspreis))
      stream.WriteBytes(Utility.Serialize(glaspreis))
      stream.WriteBytes(Utility.Serialize(eingabebreite))
      stream.WriteBytes(Utility.Serialize(eingabehoehe))
      stream.WriteBytes(Utility.Serialize(zubhoermat))
      stream.WriteBytes(Utility.Serialize(zubehoervk))
      stream.WriteBytes(Utility.Serialize(kleinteilevh))
      stream.WriteBytes(Utility.Serialize(sRollAusfuehrung))
      stream.WriteBytes(Utility.Serialize(sRollAusfuehrungtext))
      stream.WriteBytes(Utility.Serialize(rolladensystem))
      stream.WriteBytes(Utility.Serialize(rollanoben))
      stream.WriteBytes(Utility.Serialize(rollanunten))
      stream.WriteBytes(Utility.Serialize(rollfuehrseitl))
      stream.WriteBytes(Utility.Serialize(rolladenmasse))
      stream.WriteBytes(Utility.Serialize(rolladenvermassung))
      stream.WriteBytes(Utility.Serialize(sKastenSystem))
      stream.WriteBytes(Utility.Serialize(sKasten))
      stream.WriteBytes(Utility.Serialize(sPanzerSystem))
      stream.WriteBytes(Utility.Serialize(sBediensystem))
      stream.WriteBytes(Utility.Serialize(sBedienSeite))
      stream.WriteBytes(Utility.Serialize(rollfrei))
      stream.WriteBytes(Utility.Serialize(iLaufNrStueckvon))
      stream.WriteBytes(Utility.Serialize(iLaufNrStueckbis))
      stream.WriteBytes(Utility.Serialize(iPosfolgeIndex))
      stream.WriteBytes(Utility.Serialize(sVarNr))
      stream.WriteBytes(Utility.Serialize(sSprVarNr))
      stream.WriteBytes(Utility.Serialize(sSprVarText))
      stream.WriteBytes(Utility.Serialize(eGlasGewicht))
      stream.WriteBytes(Utility.Serialize(eGlasProduktGewicht))
      stream.WriteBytes(Utility.Serialize(eGlasProduktFlaeche))
      stream.WriteBytes(Utility.Serialize(eSandwichGewicht))
      stream.WriteBytes(Utility.Serialize(eBeschlagGewicht))
      stream.WriteBytes(Utility.Serialize(eHolzGewicht))
      stream.WriteBytes(Utility.Serialize(eRolladenGewicht))
      stream.WriteBytes(Utility.Serialize(eFensterGewicht))
      stream.WriteBytes(Utility.Serialize(sFensterTyp))
      stream.WriteBytes(Utility.Serialize(sVarNrBez))
      stream.WriteBytes(Utility.Serialize(sAufdProfKunst))
      stream.WriteBytes(Utility.Serialize(eAufdBrHolz))
      stream.WriteBytes(Utility.Serialize(sBelegArtKennung))
      stream.WriteBytes(Utility.Serialize(eUwWert))
      stream.WriteBytes(Utility.Serialize(sBaPosID))
      stream.WriteBytes(Utility.Serialize(iOnlineNr))
      stream.WriteBytes(Utility.Serialize(sAusfBld))
      stream.WriteBytes(Utility.Serialize(sAusfFlg))
      stream.WriteBytes(Utility.Serialize(sAusfSpr))
      stream.WriteBytes(Utility.Serialize(sBelegArt))
      stream.WriteBytes(Utility.Serialize(iAlternativPos))
      stream.WriteBytes(Utility.Serialize(iPrfAendModusPos))
      stream.WriteBytes(Utility.Serialize(iPrfAendModusGrd))
      stream.WriteBytes(Utility.Serialize(iPrfAendModusRol))
      stream.WriteBytes(Utility.Serialize(sNutFalz))
      stream.WriteBytes(Utility.Serialize(sStdFlgSys))
      stream.WriteBytes(Utility.Serialize(sStdFlgSysAlu))
      stream.WriteBytes(Utility.Serialize(sStandardGlas))
      stream.WriteBytes(Utility.Serialize(sSonderGlas))
      stream.WriteBytes(Utility.Serialize(iRandvbleisteNr))
      stream.WriteBytes(Utility.Serialize(iRandvbleisteFarbNr))
      stream.WriteBytes(Utility.Serialize(sAnstrich))
      stream.WriteBytes(Utility.Serialize(sOberflaeche))
      stream.WriteBytes(Utility.Serialize(sPaletteI))
      stream.WriteBytes(Utility.Serialize(sPaletteA))
      stream.WriteBytes(Utility.Serialize(iAnstrichGrp))
      stream.WriteBytes(Utility.Serialize(iInclAlternativPos))
      stream.WriteBytes(Utility.Serialize(gmxsatzv))
      stream.WriteBytes(Utility.Serialize(gmxsatzb))
      stream.WriteBytes(Utility.Serialize(m_sGrdSchema))
      stream.WriteBytes(Utility.Serialize(m_sGrdVariante))
      stream.WriteBytes(Utility.Serialize(m_sGrdVarianteU))
      stream.WriteBytes(Utility.Serialize(m_sGrdVarianteRoll))
      stream.WriteBytes(Utility.Serialize(m_sGrdVarianteJ))
      stream.WriteBytes(Utility.Serialize(m_sGrdVarianteF))
      stream.WriteBytes(Utility.Serialize(sProfilgruppeU))
      stream.WriteBytes(Utility.Serialize(m_sRolladenVorlage))
      stream.WriteBytes(Utility.Serialize(m_sJalousieVorlage))
      stream.WriteBytes(Utility.Serialize(m_sFliegengitterVorlage))
      stream.WriteBytes(Utility.Serialize(sHersteller))
      stream.WriteBytes(Utility.Serialize(sRaltonBld))
      stream.WriteBytes(Utility.Serialize(sRaltonFlg))
      stream.WriteBytes(Utility.Serialize(sRaltonSpr))
      stream.WriteBytes(Utility.Serialize(iAusfNrDichtung))
      stream.WriteBytes(Utility.Serialize(sAusfHolz))
      stream.WriteBytes(Utility.Serialize(eTechWertg))
      stream.WriteBytes(Utility.Serialize(eTechWertLt))
      stream.WriteBytes(Utility.Serialize(iBeschichtungsArt))
      stream.WriteBytes(Utility.Serialize(sBeschichterBld))
      stream.WriteBytes(Utility.Serialize(sBeschichterFlg))
      stream.WriteBytes(Utility.Serialize(sBeschichterSpr))
      stream.WriteBytes(Utility.Serialize(sAusfvarianteBld))
      stream.WriteBytes(Utility.Serialize(sAusfvarianteFlg))
      stream.WriteBytes(Utility.Serialize(sAusfvarianteSpr))
      stream.WriteBytes(Utility.Serialize(sFremdAnbauteTypNr))
      stream.WriteBytes(Utility.Serialize(sKantelaufbau))
      stream.WriteBytes(Utility.Serialize(iIPSChip))
      stream.WriteBytes(Utility.Serialize(sSortKzAnstr))
      stream.WriteBytes(Utility.Serialize(eUwWert2NK))
      stream.WriteBytes(Utility.Serialize(sFrei))
      Return stream.ToArray()
    Finally
      stream.Flush()
      stream.Close()
    End Try
  End Function

#End Region

 End Class

End Namespace
