' Holds an Int16 together with fixed-size Int16 and TASfarbe arrays of one to three dimensions,
' and copies them into fresh arrays in Clone. The constructor hands every array to
' Utility.Initialize before use. The array getters expose the internal arrays for in-place element
' access, and the setters copy into those arrays rather than replacing them, so each array keeps
' the size declared here for the object's lifetime.
Namespace Types

  Public NotInheritable Class TKSverweistabelle
    Implements ISimpleCloneable(Of TKSverweistabelle)

#Region "Member"

    Private m_iAusfNr As Int16
    ''' <summary>
    ''' Bounds (7, 3, 3) give 8 × 4 × 4 = 128 elements; m_tAusf has the same shape.
    ''' </summary>
    Private m_iAusf(7, 3, 3) As Int16
    Private m_tAusf(7, 3, 3) As TASfarbe
    ''' <summary>
    ''' m_iRoll holds 4 elements and m_iVbFlg holds 3; m_tVbFlg is 3 × 3 = 9, while m_iVbFlgGll and
    ''' m_tVbFlgGll are both 3 × 4 = 12.
    ''' </summary>
    Private m_iRoll(3) As Int16
    Private m_iVbFlg(2) As Int16
    Private m_tVbFlg(2, 2) As TASfarbe
    Private m_iVbFlgGll(2, 3) As Int16
    Private m_tVbFlgGll(2, 3) As TASfarbe

#End Region

#Region "Constructors"

    Public Sub New()
      ' The TASfarbe arrays are passed without a fill value, unlike the Int16 ones, which get 0S.
      ' Every call goes through a property getter, which returns the backing array itself.
      Utility.Initialize(Of Int16)(iAusf, 0S)
      Utility.Initialize(Of TASfarbe)(tAusf)
      Utility.Initialize(Of Int16)(iRoll, 0S)
      Utility.Initialize(Of Int16)(iVbFlg, 0S)
      Utility.Initialize(Of TASfarbe)(tVbFlg)
      Utility.Initialize(Of Int16)(iVbFlgGll, 0S)
      Utility.Initialize(Of TASfarbe)(tVbFlgGll)
    End Sub

#End Region

#Region "Properties"

    Property iAusfNr As Int16
      Get
        Return m_iAusfNr
      End Get
      Set(value As Int16)
        m_iAusfNr = value
      End Set
    End Property

    Property iAusf As Int16(,,)
      Get
        Return m_iAusf
      End Get
      Set(value As Int16(,,))
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' Only the total element count is compared, so any three-dimensional array holding 128
        ' elements passes, and Array.Copy then fills m_iAusf in row-major order; the other array
        ' setters follow the same rule.
        If m_iAusf.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iAusf, value.Length)
      End Set
    End Property

    Property tAusf As TASfarbe(,,)
      Get
        Return m_tAusf
      End Get
      Set(value As TASfarbe(,,))
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_tAusf.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_tAusf, value.Length)
      End Set
    End Property

    Property iRoll As Int16()
      Get
        Return m_iRoll
      End Get
      Set(value As Int16())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_iRoll.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iRoll, value.Length)
      End Set
    End Property

    Property iVbFlg As Int16()
      Get
        Return m_iVbFlg
      End Get
      Set(value As Int16())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_iVbFlg.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iVbFlg, value.Length)
      End Set
    End Property

    Property tVbFlg As TASfarbe(,)
      Get
        Return m_tVbFlg
      End Get
      Set(value As TASfarbe(,))
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_tVbFlg.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_tVbFlg, value.Length)
      End Set
    End Property

    Property iVbFlgGll As Int16(,)
      Get
        Return m_iVbFlgGll
      End Get
      Set(value As Int16(,))
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_iVbFlgGll.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iVbFlgGll, value.Length)
      End Set
    End Property

    Property tVbFlgGll As TASfarbe(,)
      Get
        Return m_tVbFlgGll
      End Get
      Set(value As TASfarbe(,))
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_tVbFlgGll.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_tVbFlgGll, value.Length)
      End Set
    End Property

#End Region

#Region "ISimpleCloneable"

    Public Function Clone() As TKSverweistabelle _
      Implements ISimpleCloneable(Of TKSverweistabelle).Clone
      ' The new instance's constructor allocates and initializes its own arrays, which the
      ' following copies overwrite, so no array is shared with the source.
      Dim verweistabelle As New TKSverweistabelle
      verweistabelle.iAusfNr = iAusfNr
      Array.Copy(iAusf, verweistabelle.iAusf, iAusf.Length)
      ' The TASfarbe arrays are copied through Utility.Clone instead of Array.Copy, which leaves
      ' element duplication to that helper; the Int16 arrays are plain value copies.
      Utility.Clone(tAusf, verweistabelle.tAusf)
      Array.Copy(iRoll, verweistabelle.iRoll, iRoll.Length)
      Array.Copy(iVbFlg, verweistabelle.iVbFlg, iVbFlg.Length)
      ' Uses the fields directly rather than the properties; both reach the same arrays, since the
      ' getters return the fields.
      Utility.Clone(m_tVbFlg, verweistabelle.m_tVbFlg)
      Array.Copy(iVbFlgGll, verweistabelle.iVbFlgGll, iVbFlgGll.Length)
      Utility.Clone(m_tVbFlgGll, verweistabelle.m_tVbFlgGll)
      Return verweistabelle
    End Function

#End Region

  End Class

End Namespace
