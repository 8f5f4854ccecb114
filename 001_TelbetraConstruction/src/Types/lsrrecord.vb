' Declares the storage of lsrrecord as private fields whose types and sizes define the record. The
' fields are Int16, Int32, Single and Char scalars, FixedString members created with set lengths,
' and small arrays with fixed upper bounds. This partial part carries the ISimpleCloneable and
' ITransformable declarations, whose members are implemented in lsrrecord.methods.vb.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
    Partial Public NotInheritable Class lsrrecord
        Implements ISimpleCloneable(Of lsrrecord)
        Implements ITransformable

#Region "private variables"
        Private m_iSatzken As Int16
        ''' <summary>
        ''' FixedString members are created with New for each instance, so every record starts with
        ''' its own objects. The number is the argument passed to the FixedString constructor, 8
        ''' here.
        ''' </summary>
        Private m_sAtnr As New FixedString(8)
        Private m_iAtnrInd As Int16
        Private m_sPos As New FixedString(8)
        ''' <summary>
        ''' Char rather than FixedString despite the s prefix, so Clone copies it by assignment.
        ''' </summary>
        Private m_sPosken As Char
        Private m_iPosind As Int16
        Private m_lLfnr As Int32
        Private m_iLauf As Int16
        Private m_eStck As Single
        Private m_iPosart As Int16
        Private m_iStckart As Int16
        Private m_iAnzBereich As Int16
        Private m_sHersteller As New FixedString(20)
        Private m_sSystem As New FixedString(20)
        Private m_sBezSystem As New FixedString(100)
        Private m_sAnsOben As New FixedString(20)
        Private m_eMassFuehrOben As Single
        Private m_sAnsUnten As New FixedString(20)
        Private m_eMassFuehrUnten As Single
        Private m_eSchnittwinkel As Single
        Private m_iKastenNr As Int16
        Private m_sSysKasten As New FixedString(20)
        Private m_sBezSysKasten As New FixedString(100)
        Private m_sKasten As New FixedString(20)
        Private m_sBezKasten As New FixedString(100)
        Private m_eKastenLaenge As Single
        Private m_eKastenBereichHoehe As Single
        Private m_eKastenHoehe As Single
        Private m_eKastenTiefe As Single
        ''' <summary>
        ''' VB array declarations give the upper bound, so (1) makes two Singles, at indexes 0 and
        ''' 1. Each instance allocates its own array here, which Clone relies on as the target of
        ''' Array.Copy.
        ''' </summary>
        Private m_eKastenKorrLg(1) As Single
        Private m_eEinstFuehrKasten(1) As Single
        Private m_lPtrLSPkasten As Int32
        Private m_lPtrLSPnrGMK As Int32
        Private m_iBedienNr As Int16
        Private m_sSysBedienung As New FixedString(20)
        Private m_sBezSysBedienung As New FixedString(100)
        Private m_sBedienung As New FixedString(20)
        Private m_sBezBedienung As New FixedString(100)
        Private m_sBedienSeite As Char
        Private m_eBedienGurthoehe As Single
        Private m_iBereich As Int16
        Private m_sSysPanzer As New FixedString(20)
        Private m_sBezSysPanzer As New FixedString(100)
        Private m_sPanzer As New FixedString(20)
        Private m_sBezPanzer As New FixedString(100)
        Private m_lPtrLSPpanzer As Int32
        Private m_lPtrLSP(1) As Int32
        Private m_lPtrFuehrLSP(1) As Int32
        Private m_lPtrAbrollLSP As Int32
        Private m_lPtrLSS As Int32
        ''' <summary>
        ''' (2) makes three elements, indexes 0 to 2, one more than the other array fields.
        ''' </summary>
        Private m_eOben(2) As Single
        Private m_eUnten(2) As Single
        Private m_eLinks(1) As Single
        Private m_eRechts(1) As Single
        Private m_ePanzerBreite As Single
        Private m_ePanzerHoehe As Single
        Private m_eNutmass As Single
        Private m_eNippelAufMass As Single
        Private m_eMauerlicht As Single
        Private m_eFuehrlicht As Single
        Private m_eMontage(1) As Single
        Private m_eGurthoehe(1) As Single
        Private m_eNippelRahmen(1) As Single
        Private m_eLichteRahmen(1) As Single
        Private m_eNuttiefe(1) As Single
        Private m_eSichtfuehr(1) As Single
        ''' <summary>
        ''' Int16 despite the b prefix; it holds a 16-bit integer, not a Boolean.
        ''' </summary>
        Private m_bMassketteAusgeben As Int16
        Private m_iFeldNr As Int16
        Private m_iGlasNr As Int16
        Private m_sSystemJF As New FixedString(50)
        Private m_sSystemBezJF As New FixedString(80)
        Private m_sSystemAusfJF As New FixedString(50)
        Private m_sSystemAusfBezJF As New FixedString(80)
        Private m_sBedienArtJF As New FixedString(50)
        Private m_sBedienArtBezJF As New FixedString(80)
        Private m_iBedienSeiteJF As Int16
        Private m_sLamGewFarbeJF As New FixedString(50)
        Private m_sLamGewFarbeBezJF As New FixedString(80)
        Private m_sSchienenFarbeJF As New FixedString(50)
        Private m_sSchienenFarbeBezJF As New FixedString(80)
        Private m_iLieferArtKasten As Int16
        Private m_iLieferArtPanzer As Int16
        Private m_iLieferArtJF As Int16
        Private m_iPrfAendModus As Int16
        Private m_eEinstandFremd(1) As Single
        Private m_eAbzugFremd(1) As Single
        Private m_eEinstandKasten As Single
        ''' <summary>
        ''' Last member of the layout, a FixedString created with 90, handled after eEinstandKasten
        ''' in every method.
        ''' </summary>
        Private m_frei As New FixedString(90)
#End Region
    End Class
End Namespace
