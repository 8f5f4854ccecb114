' Groups fixed-size arrays and fixed-length string collections and offers a deep copy. Unlike the
' neighbouring ITransformable types, it has no serialization. Each one-dimensional array has three
' elements (0 To 2), and each two-dimensional array is three by three, nine elements in all. Array
' setters check for null and for total length, then copy into the existing array. The four
' string-collection setters instead swap in the passed object itself. Clone relies on both rules:
' it copies array elements into the new instance's own arrays and hands cloned collections to the
' setters.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework

Namespace Types

Public NotInheritable Class PfostenInfo
  Implements ISimpleCloneable(Of PfostenInfo)

  ''' <summary>
  ''' Three Int16 values. The getter returns this same array, so element writes by a caller change
  ''' the object directly.
  ''' </summary>
  Private m_iVbSys(0 To 2) As Int16
  Property iVbSys() As Int16()
    Get
      Return m_iVbSys
    End Get
    Set(ByVal Value As Int16())
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      ' Equal Length is required because Array.Copy writes into the fixed three-element backing
      ' array. A shorter value would leave the old trailing elements in place, and a longer one
      ' would make Array.Copy throw.
      If (m_iVbSys.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_iVbSys, Value.Length)
    End Set
  End Property

  Private m_iVbArt(0 To 2) As Int16
  Property iVbArt() As Int16()
    Get
      Return m_iVbArt
    End Get
    Set(ByVal Value As Int16())
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_iVbArt.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_iVbArt, Value.Length)
    End Set
  End Property

  Private m_bKeineStirnFalz(0 To 2) As Boolean
  Property bKeineStirnFalz() As Boolean()
    Get
      Return m_bKeineStirnFalz
    End Get
    Set(ByVal Value As Boolean())
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_bKeineStirnFalz.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_bKeineStirnFalz, Value.Length)
    End Set
  End Property

  Private m_bSenkrecht(0 To 2) As Boolean
  Property bSenkrecht() As Boolean()
    Get
      Return m_bSenkrecht
    End Get
    Set(ByVal Value As Boolean())
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_bSenkrecht.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_bSenkrecht, Value.Length)
    End Set
  End Property

  Private m_iIdxLR(0 To 2) As Int16
  Property iIdxLR() As Int16()
    Get
      Return m_iIdxLR
    End Get
    Set(ByVal Value As Int16())
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_iIdxLR.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_iIdxLR, Value.Length)
    End Set
  End Property

  Private m_iIdxPmBld(0 To 2) As Int16
  Property iIdxPmBld() As Int16()
    Get
      Return m_iIdxPmBld
    End Get
    Set(ByVal Value As Int16())
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_iIdxPmBld.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_iIdxPmBld, Value.Length)
    End Set
  End Property

  ''' <summary>
  ''' The setter below stores the passed collection itself rather than copying it, so the caller and
  ''' this object share it afterwards. Clone avoids that sharing by passing a cloned collection.
  ''' </summary>
  Private m_sKzEck As New FixedStringCollection(2, 1)
  Property sKzEck() As FixedStringCollection
    Get
      Return m_sKzEck
    End Get
    Set(ByVal Value As FixedStringCollection)
      ' Only null is rejected and no size is compared, so a collection of any shape replaces the
      ' one created here.
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property

      m_sKzEck = Value
    End Set
  End Property

  Private m_sEckvb As New FixedStringCollection(2, 11)
  Property sEckvb() As FixedStringCollection
    Get
      Return m_sEckvb
    End Get
    Set(ByVal Value As FixedStringCollection)
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property

      m_sEckvb = Value
    End Set
  End Property

  Private m_sLfalz As New FixedStringArray2D(New Dimension(2), New Dimension(2), 11)
  Property sLfalz() As FixedStringArray2D
    Get
      Return m_sLfalz
    End Get
    Set(ByVal Value As FixedStringArray2D)
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property

      m_sLfalz = Value
    End Set
  End Property

  Private m_sGfalz As New FixedStringArray2D(New Dimension(2), New Dimension(2), 11)
  Property sGfalz() As FixedStringArray2D
    Get
      Return m_sGfalz
    End Get
    Set(ByVal Value As FixedStringArray2D)
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property

      m_sGfalz = Value
    End Set
  End Property

  ''' <summary>
  ''' Three by three, so Length is 9, and that total is what the setter compares.
  ''' </summary>
  Private m_bWschiene(0 To 2, 0 To 2) As Boolean
  Property bWschiene() As Boolean(,)
    Get
      Return m_bWschiene
    End Get
    Set(ByVal Value As Boolean(,))
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      ' Only the total element count is checked, so any Boolean(,) with nine elements passes.
      ' Array.Copy then fills the backing array in row-major order: a 1-by-9 value lands as rows
      ' (0,0..2), (1,0..2), (2,0..2).
      If (m_bWschiene.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_bWschiene, Value.Length)
    End Set
  End Property

  Private m_eLfalz(0 To 2, 0 To 2) As Single
  Property eLfalz() As Single(,)
    Get
      Return m_eLfalz
    End Get
    Set(ByVal Value As Single(,))
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_eLfalz.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_eLfalz, Value.Length)
    End Set
  End Property

  Private m_eGfalz(0 To 2, 0 To 2) As Single
  Property eGfalz() As Single(,)
    Get
      Return m_eGfalz
    End Get
    Set(ByVal Value As Single(,))
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_eGfalz.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_eGfalz, Value.Length)
    End Set
  End Property

  ''' <summary>
  ''' This is a three-by-three Single array and is separate from the scalar eZE property on
  ''' PfostenStirnseite.
  ''' </summary>
  Private m_eZE(0 To 2, 0 To 2) As Single
  Property eZE() As Single(,)
    Get
      Return m_eZE
    End Get
    Set(ByVal Value As Single(,))
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_eZE.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_eZE, Value.Length)
    End Set
  End Property

  Private m_iSeite(0 To 2, 0 To 2) As Int16
  Property iSeite() As Int16(,)
    Get
      Return m_iSeite
    End Get
    Set(ByVal Value As Int16(,))
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_iSeite.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_iSeite, Value.Length)
    End Set
  End Property

  Private m_iKzSeite(0 To 2, 0 To 2) As Int16
  Property iKzSeite() As Int16(,)
    Get
      Return m_iKzSeite
    End Get
    Set(ByVal Value As Int16(,))
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_iKzSeite.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_iKzSeite, Value.Length)
    End Set
  End Property

#Region "Methods (1)"

  Public Overloads Function Clone() As PfostenInfo Implements ISimpleCloneable(Of PfostenInfo).Clone
    ' New() runs first and zero-fills the arrays, and the copies below then overwrite every
    ' element.
    Dim result As PfostenInfo = New PfostenInfo()

    With result
      ' The getter on result returns that instance's own backing array, so Array.Copy writes
      ' straight into the new object and no array is shared with Me.
      Array.Copy(iVbSys, .iVbSys, iVbSys.Length)
      Array.Copy(iVbArt, .iVbArt, iVbArt.Length)
      Array.Copy(bKeineStirnFalz, .bKeineStirnFalz, bKeineStirnFalz.Length)
      Array.Copy(bSenkrecht, .bSenkrecht, bSenkrecht.Length)
      Array.Copy(iIdxLR, .iIdxLR, iIdxLR.Length)
      Array.Copy(iIdxPmBld, .iIdxPmBld, iIdxPmBld.Length)

      ' Cloned before assignment because the setter keeps the reference; assigning Me.sKzEck
      ' directly would make both instances edit one collection.
      .sKzEck = Me.sKzEck.Clone()
      .sEckvb = Me.sEckvb.Clone()
      .sLfalz = Me.sLfalz.Clone()
      .sGfalz = Me.sGfalz.Clone()

      ' The two-dimensional copies move all nine elements in row-major order, so each value keeps
      ' its (row, column) position.
      Array.Copy(bWschiene, .bWschiene, bWschiene.Length)
      Array.Copy(eLfalz, .eLfalz, eLfalz.Length)
      Array.Copy(eGfalz, .eGfalz, eGfalz.Length)
      Array.Copy(eZE, .eZE, eZE.Length)
      Array.Copy(iSeite, .iSeite, iSeite.Length)
      Array.Copy(iKzSeite, .iKzSeite, iKzSeite.Length)
    End With

    Return result
  End Function

#End Region

#Region "Constructors (1)"

  ''' <summary>
  ''' Passes each of the twelve arrays to Utility.Initialize with False, 0S or 0.0F to match its
  ''' element type. The four string collections get no such call and keep what their field
  ''' initializers built.
  ''' </summary>
  Public Sub New()
    Utility.Initialize(iVbSys, 0S)
    Utility.Initialize(iVbArt, 0S)
    Utility.Initialize(bKeineStirnFalz, False)
    Utility.Initialize(bSenkrecht, False)
    Utility.Initialize(iIdxLR, 0S)
    Utility.Initialize(iIdxPmBld, 0S)
    Utility.Initialize(bWschiene, False)
    Utility.Initialize(eLfalz, 0.0F)
    Utility.Initialize(eGfalz, 0.0F)
    Utility.Initialize(eZE, 0.0F)
    Utility.Initialize(iSeite, 0S)
    Utility.Initialize(iKzSeite, 0S)
  End Sub

#End Region

End Class

End Namespace
