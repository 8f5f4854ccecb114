Imports System.Runtime.Serialization
Imports Telbetra.Framework

Namespace Types

    <DataContract(Namespace:=Namespaces.Serialization.Types.Construction.Current)> _
    Public NotInheritable Class TKSvorbelegungen
        Implements ISimpleCloneable(Of TKSvorbelegungen)

#Region "Fields"
        '
        ' Telbetra.Construction.VORBELEGUNGEN
        '
        <DataMember()> Private m_eFaktorPfRi As Single

        <DataMember()> Private m_eFaktorStlp As Single

        <DataMember()> Private m_eGrzwinkelGehrung As Single

        <DataMember()> Private m_eMinRestBr As Single

        <DataMember()> Private m_eZugabeBiegeteilBogen As Single

        <DataMember()> Private m_eZugabeBiegeteilGerade As Single

        <DataMember()> Private m_eToleranzWinkel As Single

        <DataMember()> Private m_eAuflageAbstand As Single

        <DataMember()> Private m_eDurchbiegung As Single

        <DataMember()> Private m_eMaxDurchbiegung As Single

        <DataMember()> Private m_iKzGllFormel(1) As Short ' index: base 1, range: 1 to 2

        <DataMember()> Private m_iWindZonen As Short

        <DataMember()> Private m_bBogenAlsU As Boolean

        <DataMember()> Private m_bBldAnKoppVerstaerken As Boolean

        <DataMember()> Private m_bPfRiVerstaerktBld As Boolean

        <DataMember()> Private m_bPfRiVerstaerktPfRi As Boolean

        <DataMember()> Private m_bSprVerstaerktBld As Boolean

        <DataMember()> Private m_bSprVerstaerktPfRi As Boolean

        <DataMember()> Private m_bSprVerstaerktFlg As Boolean

        <DataMember()> Private m_bStulpBeschlagsFalzNeu As Boolean

        <DataMember()> Private m_bMeldungDichtVar As Boolean

        <DataMember()> Private m_bProfilDickenKontrolle As Boolean

        <DataMember()> Private m_bPruefeObStulpDrehung As Boolean

        <DataMember()> Private m_bFlgStulpDrehen As Boolean

        <DataMember()> Private m_bBldStulpDrehen As Boolean

        <DataMember()> Private m_bPruefeStulpObDrehung As Boolean

        <DataMember()> Private m_bWindlastAktiv As Boolean

        <DataMember()> Private m_bKeineIyBerechnungBeiFlgGrDia As Boolean

        <DataMember()> Private m_bKeineIyBerechnungBeiBldUnten As Boolean

        <DataMember()> Private m_bUfUeberProfil As Boolean

        <DataMember()> Private m_bFlgEinstAngleichen As Boolean

        <DataMember()> Private m_bBesEinstAngleichen As Boolean

        <DataMember()> Private m_bUfAufdKoppAuswerten As Boolean

        <DataMember()> Private m_yFlgVstAusw As Byte

        <DataMember()> Private m_yIdxStLg As Byte

        <DataMember()> Private m_yKsZuschnitt As Byte

        <DataMember()> Private m_yEckPtr(10) As Byte ' index: base 0, range: 0 to 10

        <DataMember()> Private m_yEckVbRedGlas(24) As Byte ' index: base 0, range: 0 to 24

        <DataMember()> Private m_sEckvb(24) As String ' index: base 0, range: 0 to 24

        <DataMember()> Private m_sBezEckVb(24) As String ' index: base 0, range: 0 to 24

        <DataMember()> Private m_sEckvbGD(1, 5) As String ' multidim index: b: base 1, r: 1 to 2 b: base 1, r: 1 to 6

        <DataMember()> Private m_sBezEckVbGD(1, 5) As String ' multidim index: b: base 1, r: 1 to 2 b: base 1, r: 1 to 6

        <DataMember()> Private m_sEckvbGll(1) As String ' index: base 1, range: 1 to 2
#End Region

#Region "Constructor"
        Public Sub New()
            '
            ' Telbetra.Construction.VORBELEGUNGEN
            '
            Utility.Initialize(Of Short)(m_iKzGllFormel, 0)

            Utility.Initialize(Of Byte)(m_yEckPtr, 0)
            Utility.Initialize(Of Byte)(m_yEckVbRedGlas, 0)

            Utility.Initialize(Of String)(m_sEckvb, String.Empty)
            Utility.Initialize(Of String)(m_sBezEckVb, String.Empty)

            Utility.Initialize(Of String)(m_sEckvbGD, String.Empty)
            Utility.Initialize(Of String)(m_sBezEckVbGD, String.Empty)

            Utility.Initialize(Of String)(m_sEckvbGll, String.Empty)
        End Sub
#End Region 'Constructor

#Region "Properties"
        Public Property eFaktorPfRi() As Single
            Get
                Return m_eFaktorPfRi
            End Get
            Set(ByVal value As Single)
                m_eFaktorPfRi = value
            End Set
        End Property

        Public Property eFaktorStlp() As Single
            Get
                Return m_eFaktorStlp
            End Get
            Set(ByVal value As Single)
                m_eFaktorStlp = value
            End Set
        End Property

        Public Property eGrzwinkelGehrung() As Single
            Get
                Return m_eGrzwinkelGehrung
            End Get
            Set(ByVal value As Single)
                m_eGrzwinkelGehrung = value
            End Set
        End Property

        Public Property eMinRestBr() As Single
            Get
                Return m_eMinRestBr
            End Get
            Set(ByVal value As Single)
                m_eMinRestBr = value
            End Set
        End Property

        Public Property eZugabeBiegeteilBogen() As Single
            Get
                Return m_eZugabeBiegeteilBogen
            End Get
            Set(ByVal value As Single)
                m_eZugabeBiegeteilBogen = value
            End Set
        End Property

        Public Property eZugabeBiegeteilGerade() As Single
            Get
                Return m_eZugabeBiegeteilGerade
            End Get
            Set(ByVal value As Single)
                m_eZugabeBiegeteilGerade = value
            End Set
        End Property

        Public Property eToleranzWinkel() As Single
            Get
                Return m_eToleranzWinkel
            End Get
            Set(ByVal value As Single)
                m_eToleranzWinkel = value
            End Set
        End Property

        Public Property eAuflageAbstand() As Single
            Get
                Return m_eAuflageAbstand
            End Get
            Set(ByVal value As Single)
                m_eAuflageAbstand = value
            End Set
        End Property

        Public Property eDurchbiegung() As Single
            Get
                Return m_eDurchbiegung
            End Get
            Set(ByVal value As Single)
                m_eDurchbiegung = value
            End Set
        End Property

        Public Property eMaxDurchbiegung() As Single
            Get
                Return m_eMaxDurchbiegung
            End Get
            Set(ByVal value As Single)
                m_eMaxDurchbiegung = value
            End Set
        End Property

        Public Property iKzGllFormel() As Short()
            Get
                Return m_iKzGllFormel
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iKzGllFormel.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iKzGllFormel, value.Length)
            End Set
        End Property

        Public Property iWindZonen() As Short
            Get
                Return m_iWindZonen
            End Get
            Set(ByVal value As Short)
                m_iWindZonen = value
            End Set
        End Property

        Public Property bBogenAlsU() As Boolean
            Get
                Return m_bBogenAlsU
            End Get
            Set(ByVal value As Boolean)
                m_bBogenAlsU = value
            End Set
        End Property

        Public Property bBldAnKoppVerstaerken() As Boolean
            Get
                Return m_bBldAnKoppVerstaerken
            End Get
            Set(ByVal value As Boolean)
                m_bBldAnKoppVerstaerken = value
            End Set
        End Property

        Public Property bPfRiVerstaerktBld() As Boolean
            Get
                Return m_bPfRiVerstaerktBld
            End Get
            Set(ByVal value As Boolean)
                m_bPfRiVerstaerktBld = value
            End Set
        End Property

        Public Property bPfRiVerstaerktPfRi() As Boolean
            Get
                Return m_bPfRiVerstaerktPfRi
            End Get
            Set(ByVal value As Boolean)
                m_bPfRiVerstaerktPfRi = value
            End Set
        End Property

        Public Property bSprVerstaerktBld() As Boolean
            Get
                Return m_bSprVerstaerktBld
            End Get
            Set(ByVal value As Boolean)
                m_bSprVerstaerktBld = value
            End Set
        End Property

        Public Property bSprVerstaerktPfRi() As Boolean
            Get
                Return m_bSprVerstaerktPfRi
            End Get
            Set(ByVal value As Boolean)
                m_bSprVerstaerktPfRi = value
            End Set
        End Property

        Public Property bSprVerstaerktFlg() As Boolean
            Get
                Return m_bSprVerstaerktFlg
            End Get
            Set(ByVal value As Boolean)
                m_bSprVerstaerktFlg = value
            End Set
        End Property

        Public Property bStulpBeschlagsFalzNeu() As Boolean
            Get
                Return m_bStulpBeschlagsFalzNeu
            End Get
            Set(ByVal value As Boolean)
                m_bStulpBeschlagsFalzNeu = value
            End Set
        End Property

        Public Property bMeldungDichtVar() As Boolean
            Get
                Return m_bMeldungDichtVar
            End Get
            Set(ByVal value As Boolean)
                m_bMeldungDichtVar = value
            End Set
        End Property

        Public Property bProfilDickenKontrolle() As Boolean
            Get
                Return m_bProfilDickenKontrolle
            End Get
            Set(ByVal value As Boolean)
                m_bProfilDickenKontrolle = value
            End Set
        End Property

        Public Property bPruefeObStulpDrehung() As Boolean
            Get
                Return m_bPruefeObStulpDrehung
            End Get
            Set(ByVal value As Boolean)
                m_bPruefeObStulpDrehung = value
            End Set
        End Property

        Public Property bFlgStulpDrehen() As Boolean
            Get
                Return m_bFlgStulpDrehen
            End Get
            Set(ByVal value As Boolean)
                m_bFlgStulpDrehen = value
            End Set
        End Property

        Public Property bBldStulpDrehen() As Boolean
            Get
                Return m_bBldStulpDrehen
            End Get
            Set(ByVal value As Boolean)
                m_bBldStulpDrehen = value
            End Set
        End Property

        Public Property bPruefeStulpObDrehung() As Boolean
            Get
                Return m_bPruefeStulpObDrehung
            End Get
            Set(ByVal value As Boolean)
                m_bPruefeStulpObDrehung = value
            End Set
        End Property

        Public Property bWindlastAktiv() As Boolean
            Get
                Return m_bWindlastAktiv
            End Get
            Set(ByVal value As Boolean)
                m_bWindlastAktiv = value
            End Set
        End Property

        Public Property bKeineIyBerechnungBeiFlgGrDia() As Boolean
            Get
                Return m_bKeineIyBerechnungBeiFlgGrDia
            End Get
            Set(ByVal value As Boolean)
                m_bKeineIyBerechnungBeiFlgGrDia = value
            End Set
        End Property

        Public Property bKeineIyBerechnungBeiBldUnten() As Boolean
            Get
                Return m_bKeineIyBerechnungBeiBldUnten
            End Get
            Set(ByVal value As Boolean)
                m_bKeineIyBerechnungBeiBldUnten = value
            End Set
        End Property

        Public Property bUfUeberProfil() As Boolean
            Get
                Return m_bUfUeberProfil
            End Get
            Set(ByVal value As Boolean)
                m_bUfUeberProfil = value
            End Set
        End Property

        Public Property bFlgEinstAngleichen() As Boolean
            Get
                Return m_bFlgEinstAngleichen
            End Get
            Set(ByVal value As Boolean)
                m_bFlgEinstAngleichen = value
            End Set
        End Property

        Public Property bBesEinstAngleichen() As Boolean
            Get
                Return m_bBesEinstAngleichen
            End Get
            Set(ByVal value As Boolean)
                m_bBesEinstAngleichen = value
            End Set
        End Property

        Public Property bUfAufdKoppAuswerten() As Boolean
            Get
                Return m_bUfAufdKoppAuswerten
            End Get
            Set(ByVal value As Boolean)
                m_bUfAufdKoppAuswerten = value
            End Set
        End Property

        Public Property yFlgVstAusw() As Byte
            Get
                Return m_yFlgVstAusw
            End Get
            Set(ByVal value As Byte)
                m_yFlgVstAusw = value
            End Set
        End Property

        Public Property yIdxStLg() As Byte
            Get
                Return m_yIdxStLg
            End Get
            Set(ByVal value As Byte)
                m_yIdxStLg = value
            End Set
        End Property

        Public Property yKsZuschnitt() As Byte
            Get
                Return m_yKsZuschnitt
            End Get
            Set(ByVal value As Byte)
                m_yKsZuschnitt = value
            End Set
        End Property

        Public Property yEckPtr() As Byte()
            Get
                Return m_yEckPtr
            End Get
            Set(ByVal value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_yEckPtr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_yEckPtr, value.Length)
            End Set
        End Property

        Public Property yEckVbRedGlas() As Byte()
            Get
                Return m_yEckVbRedGlas
            End Get
            Set(ByVal value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_yEckVbRedGlas.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_yEckVbRedGlas, value.Length)
            End Set
        End Property

        Public Property sEckvb() As String()
            Get
                Return m_sEckvb
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sEckvb.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sEckvb, value.Length)
            End Set
        End Property

        Public Property sBezEckVb() As String()
            Get
                Return m_sBezEckVb
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sBezEckVb.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sBezEckVb, value.Length)
            End Set
        End Property

        Public Property sEckvbGD() As String(,)
            Get
                Return m_sEckvbGD
            End Get
            Set(ByVal value As String(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sEckvbGD.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sEckvbGD, value.Length)
            End Set
        End Property

        Public Property sBezEckVbGD() As String(,)
            Get
                Return m_sBezEckVbGD
            End Get
            Set(ByVal value As String(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sBezEckVbGD.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sBezEckVbGD, value.Length)
            End Set
        End Property

        Public Property sEckvbGll() As String()
            Get
                Return m_sEckvbGll
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sEckvbGll.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sEckvbGll, value.Length)
            End Set
        End Property
#End Region 'Properties

#Region "Methods"
        Public Function Clone() As TKSvorbelegungen Implements ISimpleCloneable(Of TKSvorbelegungen).Clone
            Dim other As New TKSvorbelegungen
            '
            ' Telbetra.Construction.VORBELEGUNGEN
            '
            other.eFaktorPfRi = eFaktorPfRi
            other.eFaktorStlp = eFaktorStlp
            other.eGrzwinkelGehrung = eGrzwinkelGehrung
            other.eMinRestBr = eMinRestBr
            other.eZugabeBiegeteilBogen = eZugabeBiegeteilBogen
            other.eZugabeBiegeteilGerade = eZugabeBiegeteilGerade
            other.eToleranzWinkel = eToleranzWinkel
            other.eAuflageAbstand = eAuflageAbstand
            other.eDurchbiegung = eDurchbiegung
            other.eMaxDurchbiegung = eMaxDurchbiegung

            Array.Copy(iKzGllFormel, other.iKzGllFormel, iKzGllFormel.Length)
            other.iWindZonen = iWindZonen

            other.bBogenAlsU = bBogenAlsU
            other.bBldAnKoppVerstaerken = bBldAnKoppVerstaerken
            other.bPfRiVerstaerktBld = bPfRiVerstaerktBld
            other.bPfRiVerstaerktPfRi = bPfRiVerstaerktPfRi
            other.bSprVerstaerktBld = bSprVerstaerktBld
            other.bSprVerstaerktPfRi = bSprVerstaerktPfRi
            other.bSprVerstaerktFlg = bSprVerstaerktFlg
            other.bStulpBeschlagsFalzNeu = bStulpBeschlagsFalzNeu
            other.bMeldungDichtVar = bMeldungDichtVar
            other.bProfilDickenKontrolle = bProfilDickenKontrolle
            other.bPruefeObStulpDrehung = bPruefeObStulpDrehung
            other.bFlgStulpDrehen = bFlgStulpDrehen
            other.bBldStulpDrehen = bBldStulpDrehen
            other.bPruefeStulpObDrehung = bPruefeStulpObDrehung
            other.bWindlastAktiv = bWindlastAktiv
            other.bKeineIyBerechnungBeiFlgGrDia = bKeineIyBerechnungBeiFlgGrDia
            other.bKeineIyBerechnungBeiBldUnten = bKeineIyBerechnungBeiBldUnten
            other.bUfUeberProfil = bUfUeberProfil
            other.bFlgEinstAngleichen = bFlgEinstAngleichen
            other.bBesEinstAngleichen = bBesEinstAngleichen
            other.bUfAufdKoppAuswerten = bUfAufdKoppAuswerten

            other.yFlgVstAusw = yFlgVstAusw
            other.yIdxStLg = yIdxStLg
            other.yKsZuschnitt = yKsZuschnitt

            Array.Copy(yEckPtr, other.yEckPtr, yEckPtr.Length)
            Array.Copy(yEckVbRedGlas, other.yEckVbRedGlas, yEckVbRedGlas.Length)

            Utility.Clone(sEckvb, other.sEckvb)
            Utility.Clone(sBezEckVb, other.sBezEckVb)

            Utility.Clone(sEckvbGD, other.sEckvbGD)
            Utility.Clone(sBezEckVbGD, other.sBezEckVbGD)

            Utility.Clone(sEckvbGll, other.sEckvbGll)

            Return other
        End Function
#End Region 'Methods

    End Class 'TKSvorbelegungen

    <DataContract(Namespace:=Namespaces.Serialization.Types.Construction.Current)> _
    Public NotInheritable Class TKSwindlastzone
        Implements ISimpleCloneable(Of TKSwindlastzone)

#Region "Fields"
        <DataMember()> Private m_eDurchbiegung As Single

        <DataMember()> Private m_eWindlast As Single

        <DataMember()> Private m_sKennung As String = String.Empty
#End Region

#Region "Constructor"
        Public Sub New()
        End Sub
#End Region 'Constructor

#Region "Properties"
        Public Property eDurchbiegung() As Single
            Get
                Return m_eDurchbiegung
            End Get
            Set(ByVal value As Single)
                m_eDurchbiegung = value
            End Set
        End Property

        Public Property eWindlast() As Single
            Get
                Return m_eWindlast
            End Get
            Set(ByVal value As Single)
                m_eWindlast = value
            End Set
        End Property

        Public Property sKennung() As String
            Get
                Return m_sKennung
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKennung = value
            End Set
        End Property
#End Region 'Properties

#Region "Methods"
        Public Function Clone() As TKSwindlastzone Implements ISimpleCloneable(Of TKSwindlastzone).Clone
            Return New TKSwindlastzone() With _
                { _
                    .eDurchbiegung = eDurchbiegung, _
                    .eWindlast = eWindlast, _
                    .sKennung = sKennung _
                }
        End Function
#End Region 'Methods

    End Class 'TKSwindlastzone

    <DataContract(Namespace:=Namespaces.Serialization.Types.Construction.Current)> _
    Public NotInheritable Class TKSzaehler
        Implements ISimpleCloneable(Of TKSzaehler)

#Region "Fields"
        '
        ' Telbetra.Construction.ZAEHLER
        '
        <DataMember()> Private m_iIdxRsys As Short

        <DataMember()> Private m_iAusfGrd As Short

        <DataMember()> Private m_iVerweis As Short

        <DataMember()> Private m_iWindZone As Short

        <DataMember()> Private m_iBsysProf As Short

        <DataMember()> Private m_iRsysVar As Short

        <DataMember()> Private m_iRsys As Short

        <DataMember()> Private m_iFsysVar As Short

        <DataMember()> Private m_iFsys As Short

        <DataMember()> Private m_iFsysProf As Short

        <DataMember()> Private m_iFsysGrDia As Short

        <DataMember()> Private m_iFlgGrDia As Short

        <DataMember()> Private m_iFlgGrDiaLz As Short

        <DataMember()> Private m_iFlgGrDiaLzWahl As Short

        <DataMember()> Private m_iFlgGrDiaLzLinie As Short

        <DataMember()> Private m_iFlgGrDiaLzStulp As Short

        <DataMember()> Private m_iFlgGrDiaGlasDicke As Short

        <DataMember()> Private m_iStVar As Short

        <DataMember()> Private m_iEvsys As Short

        <DataMember()> Private m_iHpVar As Short

        <DataMember()> Private m_iHpIx As Short

        <DataMember()> Private m_iHp As Short

        <DataMember()> Private m_iHpFalz As Short

        <DataMember()> Private m_iHpFormel As Short

        <DataMember()> Private m_iVstAuf As Short

        <DataMember()> Private m_iVstAufP As Short

        <DataMember()> Private m_iBp As Short

        <DataMember()> Private m_iBpFormel As Short

        <DataMember()> Private m_iBpDiVar As Short

        <DataMember()> Private m_iGl As Short

        <DataMember()> Private m_iGlFormel As Short

        <DataMember()> Private m_iVs As Short

        <DataMember()> Private m_iVsFormel As Short

        <DataMember()> Private m_iVsRaster As Short

        <DataMember()> Private m_iDi As Short

        <DataMember()> Private m_iDiFormel As Short

        <DataMember()> Private m_iDiVar As Short

        <DataMember()> Private m_iDiVarZus As Short

        <DataMember()> Private m_iAktDiVar As Short

        <DataMember()> Private m_iZp As Short

        <DataMember()> Private m_iZpObj As Short

        <DataMember()> Private m_iZeit As Short

        <DataMember()> Private m_iSprVar As Short

        <DataMember()> Private m_iEckVb As Short

        <DataMember()> Private m_iVgl As Short

        <DataMember()> Private m_iVglDicke As Short

        <DataMember()> Private m_iVglSeite As Short

        <DataMember()> Private m_iAusf As Short

        <DataMember()> Private m_iStangen As Short

        <DataMember()> Private m_iVsHp As Short

        <DataMember()> Private m_iVsHpMass As Short

        <DataMember()> Private m_iVsBesFlg As Short

        <DataMember()> Private m_iVsBes As Short

        <DataMember()> Private m_iVsBesMass As Short

        <DataMember()> Private m_iZul As Short

        <DataMember()> Private m_iZultestWo As Short

        <DataMember()> Private m_iZultestWas As Short

        <DataMember()> Private m_iNeuProf As Short

        <DataMember()> Private m_iAktAusfProf As Short

        <DataMember()> Private m_iSonderFarbe As Short
#End Region

#Region "Constructor"
        Public Sub New()
        End Sub
#End Region 'Constructor

#Region "Properties"
        Public Property iIdxRsys() As Short
            Get
                Return m_iIdxRsys
            End Get
            Set(ByVal value As Short)
                m_iIdxRsys = value
            End Set
        End Property

        Public Property iAusfGrd() As Short
            Get
                Return m_iAusfGrd
            End Get
            Set(ByVal value As Short)
                m_iAusfGrd = value
            End Set
        End Property

        Public Property iVerweis() As Short
            Get
                Return m_iVerweis
            End Get
            Set(ByVal value As Short)
                m_iVerweis = value
            End Set
        End Property

        Public Property iWindZone() As Short
            Get
                Return m_iWindZone
            End Get
            Set(ByVal value As Short)
                m_iWindZone = value
            End Set
        End Property

        Public Property iBsysProf() As Short
            Get
                Return m_iBsysProf
            End Get
            Set(ByVal value As Short)
                m_iBsysProf = value
            End Set
        End Property

        Public Property iRsysVar() As Short
            Get
                Return m_iRsysVar
            End Get
            Set(ByVal value As Short)
                m_iRsysVar = value
            End Set
        End Property

        Public Property iRsys() As Short
            Get
                Return m_iRsys
            End Get
            Set(ByVal value As Short)
                m_iRsys = value
            End Set
        End Property

        Public Property iFsysVar() As Short
            Get
                Return m_iFsysVar
            End Get
            Set(ByVal value As Short)
                m_iFsysVar = value
            End Set
        End Property

        Public Property iFsys() As Short
            Get
                Return m_iFsys
            End Get
            Set(ByVal value As Short)
                m_iFsys = value
            End Set
        End Property

        Public Property iFsysProf() As Short
            Get
                Return m_iFsysProf
            End Get
            Set(ByVal value As Short)
                m_iFsysProf = value
            End Set
        End Property

        Public Property iFsysGrDia() As Short
            Get
                Return m_iFsysGrDia
            End Get
            Set(ByVal value As Short)
                m_iFsysGrDia = value
            End Set
        End Property

        Public Property iFlgGrDia() As Short
            Get
                Return m_iFlgGrDia
            End Get
            Set(ByVal value As Short)
                m_iFlgGrDia = value
            End Set
        End Property

        Public Property iFlgGrDiaLz() As Short
            Get
                Return m_iFlgGrDiaLz
            End Get
            Set(ByVal value As Short)
                m_iFlgGrDiaLz = value
            End Set
        End Property

        Public Property iFlgGrDiaLzWahl() As Short
            Get
                Return m_iFlgGrDiaLzWahl
            End Get
            Set(ByVal value As Short)
                m_iFlgGrDiaLzWahl = value
            End Set
        End Property

        Public Property iFlgGrDiaLzLinie() As Short
            Get
                Return m_iFlgGrDiaLzLinie
            End Get
            Set(ByVal value As Short)
                m_iFlgGrDiaLzLinie = value
            End Set
        End Property

        Public Property iFlgGrDiaLzStulp() As Short
            Get
                Return m_iFlgGrDiaLzStulp
            End Get
            Set(ByVal value As Short)
                m_iFlgGrDiaLzStulp = value
            End Set
        End Property

        Public Property iFlgGrDiaGlasDicke() As Short
            Get
                Return m_iFlgGrDiaGlasDicke
            End Get
            Set(ByVal value As Short)
                m_iFlgGrDiaGlasDicke = value
            End Set
        End Property

        Public Property iStVar() As Short
            Get
                Return m_iStVar
            End Get
            Set(ByVal value As Short)
                m_iStVar = value
            End Set
        End Property

        Public Property iEvsys() As Short
            Get
                Return m_iEvsys
            End Get
            Set(ByVal value As Short)
                m_iEvsys = value
            End Set
        End Property

        Public Property iHpVar() As Short
            Get
                Return m_iHpVar
            End Get
            Set(ByVal value As Short)
                m_iHpVar = value
            End Set
        End Property

        Public Property iHpIx() As Short
            Get
                Return m_iHpIx
            End Get
            Set(ByVal value As Short)
                m_iHpIx = value
            End Set
        End Property

        Public Property iHp() As Short
            Get
                Return m_iHp
            End Get
            Set(ByVal value As Short)
                m_iHp = value
            End Set
        End Property

        Public Property iHpFalz() As Short
            Get
                Return m_iHpFalz
            End Get
            Set(ByVal value As Short)
                m_iHpFalz = value
            End Set
        End Property

        Public Property iHpFormel() As Short
            Get
                Return m_iHpFormel
            End Get
            Set(ByVal value As Short)
                m_iHpFormel = value
            End Set
        End Property

        Public Property iVstAuf() As Short
            Get
                Return m_iVstAuf
            End Get
            Set(ByVal value As Short)
                m_iVstAuf = value
            End Set
        End Property

        Public Property iVstAufP() As Short
            Get
                Return m_iVstAufP
            End Get
            Set(ByVal value As Short)
                m_iVstAufP = value
            End Set
        End Property

        Public Property iBp() As Short
            Get
                Return m_iBp
            End Get
            Set(ByVal value As Short)
                m_iBp = value
            End Set
        End Property

        Public Property iBpFormel() As Short
            Get
                Return m_iBpFormel
            End Get
            Set(ByVal value As Short)
                m_iBpFormel = value
            End Set
        End Property

        Public Property iBpDiVar() As Short
            Get
                Return m_iBpDiVar
            End Get
            Set(ByVal value As Short)
                m_iBpDiVar = value
            End Set
        End Property

        Public Property iGl() As Short
            Get
                Return m_iGl
            End Get
            Set(ByVal value As Short)
                m_iGl = value
            End Set
        End Property

        Public Property iGlFormel() As Short
            Get
                Return m_iGlFormel
            End Get
            Set(ByVal value As Short)
                m_iGlFormel = value
            End Set
        End Property

        Public Property iVs() As Short
            Get
                Return m_iVs
            End Get
            Set(ByVal value As Short)
                m_iVs = value
            End Set
        End Property

        Public Property iVsFormel() As Short
            Get
                Return m_iVsFormel
            End Get
            Set(ByVal value As Short)
                m_iVsFormel = value
            End Set
        End Property

        Public Property iVsRaster() As Short
            Get
                Return m_iVsRaster
            End Get
            Set(ByVal value As Short)
                m_iVsRaster = value
            End Set
        End Property

        Public Property iDi() As Short
            Get
                Return m_iDi
            End Get
            Set(ByVal value As Short)
                m_iDi = value
            End Set
        End Property

        Public Property iDiFormel() As Short
            Get
                Return m_iDiFormel
            End Get
            Set(ByVal value As Short)
                m_iDiFormel = value
            End Set
        End Property

        Public Property iDiVar() As Short
            Get
                Return m_iDiVar
            End Get
            Set(ByVal value As Short)
                m_iDiVar = value
            End Set
        End Property

        Public Property iDiVarZus() As Short
            Get
                Return m_iDiVarZus
            End Get
            Set(ByVal value As Short)
                m_iDiVarZus = value
            End Set
        End Property

        Public Property iAktDiVar() As Short
            Get
                Return m_iAktDiVar
            End Get
            Set(ByVal value As Short)
                m_iAktDiVar = value
            End Set
        End Property

        Public Property iZp() As Short
            Get
                Return m_iZp
            End Get
            Set(ByVal value As Short)
                m_iZp = value
            End Set
        End Property

        Public Property iZpObj() As Short
            Get
                Return m_iZpObj
            End Get
            Set(ByVal value As Short)
                m_iZpObj = value
            End Set
        End Property

        Public Property iZeit() As Short
            Get
                Return m_iZeit
            End Get
            Set(ByVal value As Short)
                m_iZeit = value
            End Set
        End Property

        Public Property iSprVar() As Short
            Get
                Return m_iSprVar
            End Get
            Set(ByVal value As Short)
                m_iSprVar = value
            End Set
        End Property

        Public Property iEckVb() As Short
            Get
                Return m_iEckVb
            End Get
            Set(ByVal value As Short)
                m_iEckVb = value
            End Set
        End Property

        Public Property iVgl() As Short
            Get
                Return m_iVgl
            End Get
            Set(ByVal value As Short)
                m_iVgl = value
            End Set
        End Property

        Public Property iVglDicke() As Short
            Get
                Return m_iVglDicke
            End Get
            Set(ByVal value As Short)
                m_iVglDicke = value
            End Set
        End Property

        Public Property iVglSeite() As Short
            Get
                Return m_iVglSeite
            End Get
            Set(ByVal value As Short)
                m_iVglSeite = value
            End Set
        End Property

        Public Property iAusf() As Short
            Get
                Return m_iAusf
            End Get
            Set(ByVal value As Short)
                m_iAusf = value
            End Set
        End Property

        Public Property iStangen() As Short
            Get
                Return m_iStangen
            End Get
            Set(ByVal value As Short)
                m_iStangen = value
            End Set
        End Property

        Public Property iVsHp() As Short
            Get
                Return m_iVsHp
            End Get
            Set(ByVal value As Short)
                m_iVsHp = value
            End Set
        End Property

        Public Property iVsHpMass() As Short
            Get
                Return m_iVsHpMass
            End Get
            Set(ByVal value As Short)
                m_iVsHpMass = value
            End Set
        End Property

        Public Property iVsBesFlg() As Short
            Get
                Return m_iVsBesFlg
            End Get
            Set(ByVal value As Short)
                m_iVsBesFlg = value
            End Set
        End Property

        Public Property iVsBes() As Short
            Get
                Return m_iVsBes
            End Get
            Set(ByVal value As Short)
                m_iVsBes = value
            End Set
        End Property

        Public Property iVsBesMass() As Short
            Get
                Return m_iVsBesMass
            End Get
            Set(ByVal value As Short)
                m_iVsBesMass = value
            End Set
        End Property

        Public Property iZul() As Short
            Get
                Return m_iZul
            End Get
            Set(ByVal value As Short)
                m_iZul = value
            End Set
        End Property

        Public Property iZultestWo() As Short
            Get
                Return m_iZultestWo
            End Get
            Set(ByVal value As Short)
                m_iZultestWo = value
            End Set
        End Property

        Public Property iZultestWas() As Short
            Get
                Return m_iZultestWas
            End Get
            Set(ByVal value As Short)
                m_iZultestWas = value
            End Set
        End Property

        Public Property iNeuProf() As Short
            Get
                Return m_iNeuProf
            End Get
            Set(ByVal value As Short)
                m_iNeuProf = value
            End Set
        End Property

        Public Property iAktAusfProf() As Short
            Get
                Return m_iAktAusfProf
            End Get
            Set(ByVal value As Short)
                m_iAktAusfProf = value
            End Set
        End Property

        Public Property iSonderFarbe() As Short
            Get
                Return m_iSonderFarbe
            End Get
            Set(ByVal value As Short)
                m_iSonderFarbe = value
            End Set
        End Property
#End Region 'Properties

#Region "Methods"
        Public Function Clone() As TKSzaehler Implements ISimpleCloneable(Of TKSzaehler).Clone
            Return New TKSzaehler() With _
                { _
                    .iIdxRsys = iIdxRsys, _
                    .iAusfGrd = iAusfGrd, _
                    .iVerweis = iVerweis, _
                    .iWindZone = iWindZone, _
                    .iBsysProf = iBsysProf, _
                    .iRsysVar = iRsysVar, _
                    .iRsys = iRsys, _
                    .iFsysVar = iFsysVar, _
                    .iFsys = iFsys, _
                    .iFsysProf = iFsysProf, _
                    .iFsysGrDia = iFsysGrDia, _
                    .iFlgGrDia = iFlgGrDia, _
                    .iFlgGrDiaLz = iFlgGrDiaLz, _
                    .iFlgGrDiaLzWahl = iFlgGrDiaLzWahl, _
                    .iFlgGrDiaLzLinie = iFlgGrDiaLzLinie, _
                    .iFlgGrDiaLzStulp = iFlgGrDiaLzStulp, _
                    .iFlgGrDiaGlasDicke = iFlgGrDiaGlasDicke, _
                    .iStVar = iStVar, _
                    .iEvsys = iEvsys, _
                    .iHpVar = iHpVar, _
                    .iHpIx = iHpIx, _
                    .iHp = iHp, _
                    .iHpFalz = iHpFalz, _
                    .iHpFormel = iHpFormel, _
                    .iVstAuf = iVstAuf, _
                    .iVstAufP = iVstAufP, _
                    .iBp = iBp, _
                    .iBpFormel = iBpFormel, _
                    .iBpDiVar = iBpDiVar, _
                    .iGl = iGl, _
                    .iGlFormel = iGlFormel, _
                    .iVs = iVs, _
                    .iVsFormel = iVsFormel, _
                    .iVsRaster = iVsRaster, _
                    .iDi = iDi, _
                    .iDiFormel = iDiFormel, _
                    .iDiVar = iDiVar, _
                    .iDiVarZus = iDiVarZus, _
                    .iAktDiVar = iAktDiVar, _
                    .iZp = iZp, _
                    .iZpObj = iZpObj, _
                    .iZeit = iZeit, _
                    .iSprVar = iSprVar, _
                    .iEckVb = iEckVb, _
                    .iVgl = iVgl, _
                    .iVglDicke = iVglDicke, _
                    .iVglSeite = iVglSeite, _
                    .iAusf = iAusf, _
                    .iStangen = iStangen, _
                    .iVsHp = iVsHp, _
                    .iVsHpMass = iVsHpMass, _
                    .iVsBesFlg = iVsBesFlg, _
                    .iVsBes = iVsBes, _
                    .iVsBesMass = iVsBesMass, _
                    .iZul = iZul, _
                    .iZultestWo = iZultestWo, _
                    .iZultestWas = iZultestWas, _
                    .iNeuProf = iNeuProf, _
                    .iAktAusfProf = iAktAusfProf, _
                    .iSonderFarbe = iSonderFarbe _
                }
        End Function
#End Region 'Methods

    End Class 'TKSzaehler

    <DataContract(Namespace:=Namespaces.Serialization.Types.Construction.Current)> _
    Public NotInheritable Class TKSzeiten
        Implements ISimpleCloneable(Of TKSzeiten)

#Region "Fields"
        <DataMember()> Private m_eZeit As Single

        <DataMember()> Private m_iPlatz As Short

        <DataMember()> Private m_sFormel As String = String.Empty
#End Region

#Region "Constructor"
        Public Sub New()
        End Sub
#End Region 'Constructor

#Region "Properties"
        Public Property eZeit() As Single
            Get
                Return m_eZeit
            End Get
            Set(ByVal value As Single)
                m_eZeit = value
            End Set
        End Property

        Public Property iPlatz() As Short
            Get
                Return m_iPlatz
            End Get
            Set(ByVal value As Short)
                m_iPlatz = value
            End Set
        End Property

        Public Property sFormel() As String
            Get
                Return m_sFormel
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFormel = value
            End Set
        End Property
#End Region 'Properties

#Region "Methods"
        Public Function Clone() As TKSzeiten Implements ISimpleCloneable(Of TKSzeiten).Clone
            Return New TKSzeiten() With _
                { _
                    .eZeit = eZeit, _
                    .iPlatz = iPlatz, _
                    .sFormel = sFormel _
                }
        End Function
#End Region 'Methods

    End Class 'TKSzeiten

    <DataContract(Namespace:=Namespaces.Serialization.Types.Construction.Current)> _
    Public NotInheritable Class TKSzulPruefTabWas
        Implements ISimpleCloneable(Of TKSzulPruefTabWas)

#Region "Fields"
        <DataMember()> Private m_iPtrWas As Short
        <DataMember()> Private m_bSperren As Boolean
        <DataMember()> Private m_yWas As Byte
        <DataMember()> Private m_sPruef As String = String.Empty
#End Region

#Region "Constructor"
        Public Sub New()
        End Sub
#End Region 'Constructor

#Region "Properties"
        Public Property iPtrWas() As Short
            Get
                Return m_iPtrWas
            End Get
            Set(ByVal value As Short)
                m_iPtrWas = value
            End Set
        End Property

        Public Property bSperren() As Boolean
            Get
                Return m_bSperren
            End Get
            Set(ByVal value As Boolean)
                m_bSperren = value
            End Set
        End Property

        Public Property yWas() As Byte
            Get
                Return m_yWas
            End Get
            Set(ByVal value As Byte)
                m_yWas = value
            End Set
        End Property

        Public Property sPruef() As String
            Get
                Return m_sPruef
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPruef = value
            End Set
        End Property
#End Region 'Properties

#Region "Methods"
        Public Function Clone() As TKSzulPruefTabWas Implements ISimpleCloneable(Of TKSzulPruefTabWas).Clone
            Return New TKSzulPruefTabWas() With _
                { _
                    .iPtrWas = iPtrWas, _
                    .bSperren = bSperren, _
                    .yWas = yWas, _
                    .sPruef = sPruef _
                }
        End Function
#End Region 'Methods

    End Class 'TKSzulPruefTabWas

    <DataContract(Namespace:=Namespaces.Serialization.Types.Construction.Current)> _
    Public NotInheritable Class TKSzulPruefTabWo
        Implements ISimpleCloneable(Of TKSzulPruefTabWo)

#Region "Fields"
        <DataMember()> Private m_iPtrWo As Short
        <DataMember()> Private m_bSperren As Boolean
        <DataMember()> Private m_yWo As Byte
        <DataMember()> Private m_sPruef As String = String.Empty
#End Region

#Region "Constructor"
        Public Sub New()
        End Sub
#End Region 'Constructor

#Region "Properties"
        Public Property iPtrWo() As Short
            Get
                Return m_iPtrWo
            End Get
            Set(ByVal value As Short)
                m_iPtrWo = value
            End Set
        End Property

        Public Property bSperren() As Boolean
            Get
                Return m_bSperren
            End Get
            Set(ByVal value As Boolean)
                m_bSperren = value
            End Set
        End Property

        Public Property yWo() As Byte
            Get
                Return m_yWo
            End Get
            Set(ByVal value As Byte)
                m_yWo = value
            End Set
        End Property

        Public Property sPruef() As String
            Get
                Return m_sPruef
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPruef = value
            End Set
        End Property
#End Region 'Properties

#Region "Methods"
        Public Function Clone() As TKSzulPruefTabWo Implements ISimpleCloneable(Of TKSzulPruefTabWo).Clone
            Return New TKSzulPruefTabWo() With _
                { _
                    .iPtrWo = iPtrWo, _
                    .bSperren = bSperren, _
                    .yWo = yWo, _
                    .sPruef = sPruef _
                }
        End Function
#End Region 'Methods

    End Class 'TKSzulPruefTabWo

End Namespace 'Telbetra.Construction.Types
