' Carries the values of one exported article record: Single and Short values, a Boolean flag, a
' fixed-length type text, a sort character and several free strings. All numeric and Boolean
' properties are stored unchecked. Every String property and the FixedString reject Nothing, and
' the String fields start as String.Empty, so a new instance never returns Nothing through them.
' sArtTyp never keeps the caller's instance but is rebuilt at the length it already has, and Clone
' copies every property through the setters to produce a separate instance.
Namespace Types
  Public NotInheritable Class ExportArtikel : Implements ISimpleCloneable(Of ExportArtikel)

#Region " Fields "
    Private m_eMontagePos As Single
    Private m_eRabatt As Single
    Private m_ePreis As Single
    Private m_eGesPreis As Single
    Private m_eLg1 As Single
    Private m_eLg2 As Single
    Private m_iFlgNr As Short
    Private m_iSeite As Short
    Private m_iLfdNr As Short
    Private m_iStkBes As Short
    Private m_iAnzZ As Short
    Private m_iPtrZ As Short
    Private m_iArtPos As Short
    Private m_bInGarnitur As Boolean

    ''' <summary>
    ''' The sArtTyp setter passes m_sArtTyp.Length to every replacement it builds, so the length
    ''' this first instance reports carries over to all later ones.
    ''' </summary>
    Private m_sArtTyp As New Text.FixedString(10)
    ''' <summary>
    ''' The strings start as String.Empty rather than Nothing, which matches the setters below,
    ''' since they refuse Nothing.
    ''' </summary>
    Private m_sArtNr As String = String.Empty
    Private m_sArtGrp As String = String.Empty
    ''' <summary>
    ''' A Char has no Nothing check and holds Chr(0) until a value is assigned.
    ''' </summary>
    Private m_sSortkz As Char
    Private m_sTextArtikel As String = String.Empty
    Private m_sRabattGrp As String = String.Empty
    Private m_sSchenkelInfo As String = String.Empty
#End Region

#Region " Properties "
    Public Property eMontagePos() As Single
      Get
        Return m_eMontagePos
      End Get
      Set(ByVal value As Single)
        m_eMontagePos = value
      End Set
    End Property
    Public Property eRabatt() As Single
      Get
        Return m_eRabatt
      End Get
      Set(ByVal value As Single)
        m_eRabatt = value
      End Set
    End Property
    Public Property ePreis() As Single
      Get
        Return m_ePreis
      End Get
      Set(ByVal value As Single)
        m_ePreis = value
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
    Public Property eLg1() As Single
      Get
        Return m_eLg1
      End Get
      Set(ByVal value As Single)
        m_eLg1 = value
      End Set
    End Property
    Public Property eLg2() As Single
      Get
        Return m_eLg2
      End Get
      Set(ByVal value As Single)
        m_eLg2 = value
      End Set
    End Property
    Public Property iFlgNr() As Short
      Get
        Return m_iFlgNr
      End Get
      Set(ByVal value As Short)
        m_iFlgNr = value
      End Set
    End Property
    Public Property iSeite() As Short
      Get
        Return m_iSeite
      End Get
      Set(ByVal value As Short)
        m_iSeite = value
      End Set
    End Property
    Public Property iLfdNr() As Short
      Get
        Return m_iLfdNr
      End Get
      Set(ByVal value As Short)
        m_iLfdNr = value
      End Set
    End Property
    Public Property iStkBes() As Short
      Get
        Return m_iStkBes
      End Get
      Set(ByVal value As Short)
        m_iStkBes = value
      End Set
    End Property
    Public Property iAnzZ() As Short
      Get
        Return m_iAnzZ
      End Get
      Set(ByVal value As Short)
        m_iAnzZ = value
      End Set
    End Property
    Public Property iPtrZ() As Short
      Get
        Return m_iPtrZ
      End Get
      Set(ByVal value As Short)
        m_iPtrZ = value
      End Set
    End Property
    Public Property iArtPos() As Short
      Get
        Return m_iArtPos
      End Get
      Set(ByVal value As Short)
        m_iArtPos = value
      End Set
    End Property
    Public Property bInGarnitur() As Boolean
      Get
        Return m_bInGarnitur
      End Get
      Set(ByVal value As Boolean)
        m_bInGarnitur = value
      End Set
    End Property

    Public Property sArtTyp() As Text.FixedString
      Get
        Return m_sArtTyp
      End Get
      Set(ByVal value As Text.FixedString)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          ' Builds a new FixedString from the current Length and the given value rather than
          ' keeping the caller's object, so the caller cannot later change this instance's type
          ' text through its own reference.
          m_sArtTyp = New Text.FixedString(m_sArtTyp.Length, value)
        End If
      End Set
    End Property
    Public Property sArtNr() As String
      Get
        Return m_sArtNr
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sArtNr = value
        End If
      End Set
    End Property
    Public Property sArtGrp() As String
      Get
        Return m_sArtGrp
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sArtGrp = value
        End If
      End Set
    End Property
    Public Property sSortkz() As Char
      Get
        Return m_sSortkz
      End Get
      Set(ByVal value As Char)
        m_sSortkz = value
      End Set
    End Property
    Public Property sTextArtikel() As String
      Get
        Return m_sTextArtikel
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sTextArtikel = value
        End If
      End Set
    End Property
    Public Property sRabattGrp() As String
      Get
        Return m_sRabattGrp
      End Get
      Set(ByVal Value As String)
        ' The parameter is declared as Value but used as value; VB identifiers are
        ' case-insensitive, so both refer to the same parameter.
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sRabattGrp = value
        End If
      End Set
    End Property
    Public Property sSchenkelInfo() As String
      Get
        Return m_sSchenkelInfo
      End Get
      Set(ByVal Value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sSchenkelInfo = value
        End If
      End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Copies every property through the setters. The plain strings are shared, which is harmless
    ''' because .NET strings are immutable.
    ''' </summary>
    Public Function Clone() As ExportArtikel Implements ISimpleCloneable(Of ExportArtikel).Clone
      Dim retValue As New ExportArtikel
      retValue.eMontagePos = Me.eMontagePos
      retValue.eRabatt = Me.eRabatt
      retValue.ePreis = Me.ePreis
      retValue.eGesPreis = Me.eGesPreis
      retValue.eLg1 = Me.eLg1
      retValue.eLg2 = Me.eLg2
      retValue.iFlgNr = Me.iFlgNr
      retValue.iSeite = Me.iSeite
      retValue.iLfdNr = Me.iLfdNr
      retValue.iStkBes = Me.iStkBes
      retValue.iAnzZ = Me.iAnzZ
      retValue.iPtrZ = Me.iPtrZ
      retValue.iArtPos = Me.iArtPos
      retValue.bInGarnitur = Me.bInGarnitur
      ' The setter rebuilds whatever Clone returns at the existing length, so the new instance
      ' never holds the object Clone produced.
      retValue.sArtTyp = Me.sArtTyp.Clone
      retValue.sArtNr = Me.sArtNr
      retValue.sArtGrp = Me.sArtGrp
      retValue.sSortkz = Me.sSortkz
      retValue.sTextArtikel = Me.sTextArtikel
      retValue.sRabattGrp = Me.sRabattGrp
      retValue.sSchenkelInfo = Me.sSchenkelInfo
      Return retValue
    End Function
#End Region

  End Class
End Namespace
