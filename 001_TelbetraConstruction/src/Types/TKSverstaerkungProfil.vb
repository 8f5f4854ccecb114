' Holds two three-element Int16 arrays plus an Int16, a Byte and a string, with a Clone that
' duplicates the arrays. The array getters return the internal arrays directly, so callers may
' change elements in place. Their setters copy element by element into those same arrays and
' reject a different length, so the arrays themselves are never replaced.
Namespace Types

  Public NotInheritable Class TKSverstaerkungProfil
    Implements ISimpleCloneable(Of TKSverstaerkungProfil)

#Region "Member"

    ''' <summary>
    ''' Upper bound 2 gives three elements, indices 0 to 2; the setter below enforces that length,
    ''' and m_iAnz has the same size.
    ''' </summary>
    Private m_iPtr(2) As Int16
    Private m_iAnz(2) As Int16
    Private m_iPtrHp As Int16
    Private m_yVsTabNr As Byte
    Private m_sVstVar As String = String.Empty

#End Region

#Region "Constructors"

    Public Sub New()
      ' Goes through the properties, whose getters return m_iPtr and m_iAnz, so the helper
      ' receives the backing arrays themselves.
      Utility.Initialize(Of Int16)(iPtr, 0S)
      Utility.Initialize(Of Int16)(iAnz, 0S)
    End Sub

#End Region

#Region "Properties"

    Property iPtr As Int16()
      Get
        Return m_iPtr
      End Get
      Set(value As Int16())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' A value of length 2 or 4 throws ArgumentOutOfRangeException; only exactly three elements
        ' are copied in.
        If m_iPtr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iPtr, value.Length)
      End Set
    End Property

    Property iAnz As Int16()
      Get
        Return m_iAnz
      End Get
      Set(value As Int16())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_iAnz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iAnz, value.Length)
      End Set
    End Property

    Property iPtrHp As Int16
      Get
        Return m_iPtrHp
      End Get
      Set(value As Int16)
        m_iPtrHp = value
      End Set
    End Property

    Property yVsTabNr As Byte
      Get
        Return m_yVsTabNr
      End Get
      Set(value As Byte)
        m_yVsTabNr = value
      End Set
    End Property

    Property sVstVar As String
      Get
        Return m_sVstVar
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sVstVar = value
      End Set
    End Property

#End Region

#Region "ISimpleCloneable"

    Private Const s_Version As Int32 = 1

    Public Function Clone() As TKSverstaerkungProfil _
      Implements ISimpleCloneable(Of TKSverstaerkungProfil).Clone
      ' The new instance's constructor allocates its own arrays and Array.Copy fills them, so
      ' source and copy never share an array.
      Dim profil As New TKSverstaerkungProfil()
      Array.Copy(iPtr, profil.iPtr, iPtr.Length)
      Array.Copy(iAnz, profil.iAnz, iAnz.Length)
      profil.iPtrHp = iPtrHp
      profil.yVsTabNr = yVsTabNr
      profil.sVstVar = sVstVar
      Return profil
    End Function

#End Region

  End Class

End Namespace
