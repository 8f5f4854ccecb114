' Holds one exported record: an iFlgNr and iOk Short, seven iAnz…/iPtr… Short pairs with matching
' letters, two Byte values, a Char, four strings and two two-element String arrays. Scalar
' properties accept anything. The String properties reject Nothing, and the array properties
' reject Nothing and any array whose length differs from two. The constructor passes both arrays
' to Initialize with String.Empty before use. Clone copies every value into a new instance and
' hands both arrays to Utility.Clone, with the new instance's own arrays as the target.
Namespace Types
  Public NotInheritable Class ExportFluegel : Implements ISimpleCloneable(Of ExportFluegel)

#Region " Fields "
    Private m_iFlgNr As Short
    Private m_iOk As Short
    ''' <summary>
    ''' Each iAnz field is followed by an iPtr field with the same letter (S, A, Z, G, F, W, H);
    ''' Clone copies all fourteen, and nothing in this class checks one against the other.
    ''' </summary>
    Private m_iAnzS As Short
    Private m_iPtrS As Short
    Private m_iAnzA As Short
    Private m_iPtrA As Short
    Private m_iAnzZ As Short
    Private m_iPtrZ As Short
    Private m_iAnzG As Short
    Private m_iPtrG As Short
    Private m_iAnzF As Short
    Private m_iPtrF As Short
    Private m_iAnzW As Short
    Private m_iPtrW As Short
    Private m_iAnzH As Short
    Private m_iPtrH As Short
    ''' <summary>
    ''' Stored as given with no range check beyond the Byte type itself, so any value from 0 to 255
    ''' is kept.
    ''' </summary>
    Private m_yGriffSichtbar As Byte
    Private m_yGriffStulpSichtbar As Byte
    ''' <summary>
    ''' Holds Chr(0) until assigned, because Char has no Nothing check here.
    ''' </summary>
    Private m_sGriffLage As Char
    Private m_sGriff As String = String.Empty
    Private m_sGriffV As String = String.Empty

    Private m_sMVs As String = String.Empty
    Private m_sMVw As String = String.Empty
    ''' <summary>
    ''' Upper bound 1 gives two elements each; the setters below and Clone depend on that length
    ''' staying two.
    ''' </summary>
    Private m_sBez(1) As String
    Private m_sLangBez(1) As String
#End Region

#Region " Ctor "
    ''' <summary>
    ''' Initializes a new instance of the Telbetra.Construction.Types.ExportFluegel class.
    ''' </summary>
    Public Sub New()
      ' Both arrays pass through Initialize with String.Empty before the instance is returned, and
      ' Clone's new instance goes through the same step before its arrays are copied over.
      Initialize(Of String)(Me.sBez, String.Empty)
      Initialize(Of String)(Me.sLangBez, String.Empty)
    End Sub
#End Region

#Region " Properties "
    Public Property iFlgNr() As Short
      Get
        Return m_iFlgNr
      End Get
      Set(ByVal value As Short)
        m_iFlgNr = value
      End Set
    End Property
    Public Property iOk() As Short
      Get
        Return m_iOk
      End Get
      Set(ByVal value As Short)
        m_iOk = value
      End Set
    End Property
    Public Property iAnzS() As Short
      Get
        Return m_iAnzS
      End Get
      Set(ByVal value As Short)
        m_iAnzS = value
      End Set
    End Property
    Public Property iPtrS() As Short
      Get
        Return m_iPtrS
      End Get
      Set(ByVal value As Short)
        m_iPtrS = value
      End Set
    End Property
    Public Property iAnzA() As Short
      Get
        Return m_iAnzA
      End Get
      Set(ByVal value As Short)
        m_iAnzA = value
      End Set
    End Property
    Public Property iPtrA() As Short
      Get
        Return m_iPtrA
      End Get
      Set(ByVal value As Short)
        m_iPtrA = value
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
    Public Property iAnzG() As Short
      Get
        Return m_iAnzG
      End Get
      Set(ByVal value As Short)
        m_iAnzG = value
      End Set
    End Property
    Public Property iPtrG() As Short
      Get
        Return m_iPtrG
      End Get
      Set(ByVal value As Short)
        m_iPtrG = value
      End Set
    End Property
    Public Property iAnzF() As Short
      Get
        Return m_iAnzF
      End Get
      Set(ByVal value As Short)
        m_iAnzF = value
      End Set
    End Property
    Public Property iPtrF() As Short
      Get
        Return m_iPtrF
      End Get
      Set(ByVal value As Short)
        m_iPtrF = value
      End Set
    End Property
    Public Property iAnzW() As Short
      Get
        Return m_iAnzW
      End Get
      Set(ByVal value As Short)
        m_iAnzW = value
      End Set
    End Property
    Public Property iPtrW() As Short
      Get
        Return m_iPtrW
      End Get
      Set(ByVal value As Short)
        m_iPtrW = value
      End Set
    End Property
    Public Property iAnzH() As Short
      Get
        Return m_iAnzH
      End Get
      Set(ByVal value As Short)
        m_iAnzH = value
      End Set
    End Property
    Public Property iPtrH() As Short
      Get
        Return m_iPtrH
      End Get
      Set(ByVal value As Short)
        m_iPtrH = value
      End Set
    End Property
    Public Property yGriffSichtbar() As Byte
      Get
        Return m_yGriffSichtbar
      End Get
      Set(ByVal value As Byte)
        m_yGriffSichtbar = value
      End Set
    End Property
    Public Property yGriffStulpSichtbar() As Byte
      Get
        Return m_yGriffStulpSichtbar
      End Get
      Set(ByVal value As Byte)
        m_yGriffStulpSichtbar = value
      End Set
    End Property
    Public Property sGriffLage() As Char
      Get
        Return m_sGriffLage
      End Get
      Set(ByVal value As Char)
        m_sGriffLage = value
      End Set
    End Property
    Public Property sGriff() As String
      Get
        Return m_sGriff
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sGriff = value
        End If
      End Set
    End Property
    Public Property sGriffV() As String
      Get
        Return m_sGriffV
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sGriffV = value
        End If
      End Set
    End Property

    Public Property sMVs() As String
      Get
        Return m_sMVs
      End Get
      Set(ByVal Value As String)
        ' Value and value name the same parameter, because VB identifiers are case-insensitive.
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sMVs = value
        End If
      End Set
    End Property
    Public Property sMVw() As String
      Get
        Return m_sMVw
      End Get
      Set(ByVal Value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sMVw = value
        End If
      End Set
    End Property
    ''' <summary>
    ''' The getter exposes the internal array, so element assignments by a caller change this
    ''' instance directly, and the setter copies elements instead of keeping the caller's array.
    ''' Example: a String(1) array (two elements) is copied, while a String(2) array (three
    ''' elements) throws ArgumentOutOfRangeException. Elements themselves are not checked, so a
    ''' Nothing element is copied as it is.
    ''' </summary>
    Public Property sBez() As String()
      Get
        Return m_sBez
      End Get
      Set(ByVal value As String())
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        ElseIf (m_sBez.Length <> value.Length) Then
          Throw New ArgumentOutOfRangeException("value")
        Else
          Array.Copy(value, m_sBez, value.Length)
        End If
      End Set
    End Property
    Public Property sLangBez() As String()
      Get
        Return m_sLangBez
      End Get
      Set(ByVal value As String())
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        ElseIf (m_sLangBez.Length <> value.Length) Then
          Throw New ArgumentOutOfRangeException("value")
        Else
          Array.Copy(value, m_sLangBez, value.Length)
        End If
      End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Every scalar and string goes through the setters, so the Nothing checks also guard the copy.
    ''' </summary>
    Public Function Clone() As ExportFluegel Implements ISimpleCloneable(Of ExportFluegel).Clone
      Dim retValue As New ExportFluegel

      retValue.iFlgNr = Me.iFlgNr
      retValue.iOk = Me.iOk
      retValue.iAnzS = Me.iAnzS
      retValue.iPtrS = Me.iPtrS
      retValue.iAnzA = Me.iAnzA
      retValue.iPtrA = Me.iPtrA
      retValue.iAnzZ = Me.iAnzZ
      retValue.iPtrZ = Me.iPtrZ
      retValue.iAnzG = Me.iAnzG
      retValue.iPtrG = Me.iPtrG
      retValue.iAnzF = Me.iAnzF
      retValue.iPtrF = Me.iPtrF
      retValue.iAnzW = Me.iAnzW
      retValue.iPtrW = Me.iPtrW
      retValue.iAnzH = Me.iAnzH
      retValue.iPtrH = Me.iPtrH
      retValue.yGriffSichtbar = Me.yGriffSichtbar
      retValue.yGriffStulpSichtbar = Me.yGriffStulpSichtbar
      retValue.sGriffLage = Me.sGriffLage
      retValue.sGriff = Me.sGriff
      retValue.sGriffV = Me.sGriffV
      retValue.sMVs = Me.sMVs
      retValue.sMVw = Me.sMVw

      ' retValue.sBez returns the new instance's own array, so Utility.Clone receives a
      ' two-element target array that already exists and belongs to the new instance.
      Utility.Clone(Me.sBez, retValue.sBez)
      Utility.Clone(Me.sLangBez, retValue.sLangBez)
      Return retValue
    End Function
#End Region

  End Class
End Namespace
