' Stores one exported record of five Single values, seven Short values and a String key. No
' constructor is declared, so the implicit parameterless one leaves every number at zero and sKey
' at String.Empty. Only sKey validates its input, refusing Nothing. Clone copies all thirteen
' values into a new instance.
Namespace Types
  Public NotInheritable Class ExportGlasDaten : Implements ISimpleCloneable(Of ExportGlasDaten)

#Region " Fields "
    Private m_eBreite As Single
    Private m_eHoehe As Single
    Private m_eUmfang As Single
    Private m_eGewicht As Single
    Private m_eGesPreis As Single
    Private m_iModellNr As Short
    Private m_iMatArt As Short
    Private m_iMontageArt As Short
    Private m_iRahmenForm As Short
    ''' <summary>
    ''' iAnzU and iPtrU form a pair, while iPtrGP stands alone; the class stores them without
    ''' checking them against each other.
    ''' </summary>
    Private m_iAnzU As Short
    Private m_iPtrU As Short
    Private m_iPtrGP As Short
    Private m_sKey As String = String.Empty
#End Region

#Region " Ctor "
#End Region

#Region " Properties "
    Public Property eBreite() As Single
      Get
        Return m_eBreite
      End Get
      Set(ByVal value As Single)
        m_eBreite = value
      End Set
    End Property
    Public Property eHoehe() As Single
      Get
        Return m_eHoehe
      End Get
      Set(ByVal value As Single)
        m_eHoehe = value
      End Set
    End Property
    Public Property eUmfang() As Single
      Get
        Return m_eUmfang
      End Get
      Set(ByVal value As Single)
        m_eUmfang = value
      End Set
    End Property
    Public Property eGewicht() As Single
      Get
        Return m_eGewicht
      End Get
      Set(ByVal value As Single)
        m_eGewicht = value
      End Set
    End Property
    Public Property eGesPreis() As Single
      Get
        Return m_eGesPreis
      End Get
      Set(ByVal value As Single)
        m_eGesPreis = value
      End Set
    End Property
    Public Property iModellNr() As Short
      Get
        Return m_iModellNr
      End Get
      Set(ByVal value As Short)
        m_iModellNr = value
      End Set
    End Property
    Public Property iMatArt() As Short
      Get
        Return m_iMatArt
      End Get
      Set(ByVal value As Short)
        m_iMatArt = value
      End Set
    End Property
    Public Property iMontageArt() As Short
      Get
        Return m_iMontageArt
      End Get
      Set(ByVal Value As Short)
        ' The parameter is spelled Value but the body writes value; VB identifiers are
        ' case-insensitive, so both refer to the same parameter.
        m_iMontageArt = value
      End Set
    End Property
    Public Property iRahmenForm() As Short
      Get
        Return m_iRahmenForm
      End Get
      Set(ByVal Value As Short)
        m_iRahmenForm = value
      End Set
    End Property
    Public Property iAnzU() As Short
      Get
        Return m_iAnzU
      End Get
      Set(ByVal Value As Short)
        m_iAnzU = value
      End Set
    End Property
    Public Property iPtrU() As Short
      Get
        Return m_iPtrU
      End Get
      Set(ByVal value As Short)
        m_iPtrU = value
      End Set
    End Property
    Public Property iPtrGP() As Short
      Get
        Return m_iPtrGP
      End Get
      Set(ByVal value As Short)
        m_iPtrGP = value
      End Set
    End Property
    ''' <summary>
    ''' This is the only property that checks its input; together with the String.Empty field
    ''' initializer, it keeps sKey from ever returning Nothing.
    ''' </summary>
    Public Property sKey() As String
      Get
        Return m_sKey
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sKey = value
        End If
      End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Numbers are copied by value and the key string is shared, which is enough because .NET
    ''' strings are immutable.
    ''' </summary>
    Public Function Clone() As ExportGlasDaten Implements ISimpleCloneable(Of ExportGlasDaten).Clone
      Dim retValue As New ExportGlasDaten
      retValue.eBreite = Me.eBreite
      retValue.eHoehe = Me.eHoehe
      retValue.eUmfang = Me.eUmfang
      retValue.eGewicht = Me.eGewicht
      retValue.eGesPreis = Me.eGesPreis
      retValue.iModellNr = Me.iModellNr
      retValue.iMatArt = Me.iMatArt
      retValue.iMontageArt = Me.iMontageArt
      retValue.iRahmenForm = Me.iRahmenForm
      retValue.iAnzU = Me.iAnzU
      retValue.iPtrU = Me.iPtrU
      retValue.iPtrGP = Me.iPtrGP
      retValue.sKey = Me.sKey
      Return retValue
    End Function
#End Region

  End Class
End Namespace
