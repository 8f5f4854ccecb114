' Holds one record of Short and Single values, a three-element Single array and four
' FixedStringCollection instances, all exposed through get/set properties. Scalar properties store
' whatever they are given. The array and collection properties reject Nothing, and the array
' setter also demands the exact length. The constructor passes eHobel to Initialize before any
' caller can reach it. Clone builds a fresh instance, copies every scalar, copies the array
' element by element into the new instance's own array and assigns each collection's Clone result,
' so the copy shares no array with the original.
Imports Telbetra.Construction.Text

Namespace Types
  Public NotInheritable Class EvSystemteile : Implements ISimpleCloneable(Of EvSystemteile)

#Region " Fields "
    Private m_iIdx As Short
    Private m_iTeilNr As Short
    Private m_iKptr As Short
    Private m_iStdPtr As Short
    Private m_eBreite As Single
    Private m_eDicke As Single
    Private m_iBemPtr As Short
    Private m_iPtrZP As Short
    Private m_eKopplL As Single
    Private m_eKopplR As Single
    ''' <summary>
    ''' Declared with upper bound 2, so it has three elements (indices 0 to 2); the eHobel setter
    ''' and Clone both rely on this fixed length.
    ''' </summary>
    Private m_eHobel(2) As Single

    ''' <summary>
    ''' Each collection is created here, so the getters never return Nothing on a fresh instance,
    ''' and the setters below keep that true by rejecting Nothing.
    ''' </summary>
    Private m_sLaengsProf As New FixedStringCollection(2, 11)
    Private m_sSkizze As New FixedStringCollection(2, 8)
    Private m_sPrgNr As New FixedStringCollection(2, 3)
    Private m_sKantForm As New FixedStringCollection(2, 3)
#End Region

#Region " Ctor "
    ''' <summary>
    ''' Initializes a new instance of the Telbetra.Construction.Types.EvSystemteile class.
    ''' </summary>
    Public Sub New()
      ' Runs before the instance is returned, so eHobel has already been passed to Initialize with
      ' 0.0F; Clone later overwrites these values.
      Initialize(Of Single)(Me.eHobel, 0.0F)
    End Sub
#End Region

#Region " Properties "
    Public Property iIdx() As Short
      Get
        Return m_iIdx
      End Get
      Set(ByVal value As Short)
        m_iIdx = value
      End Set
    End Property
    Public Property iTeilNr() As Short
      Get
        Return m_iTeilNr
      End Get
      Set(ByVal value As Short)
        m_iTeilNr = value
      End Set
    End Property
    Public Property iKptr() As Short
      Get
        Return m_iKptr
      End Get
      Set(ByVal value As Short)
        m_iKptr = value
      End Set
    End Property
    Public Property iStdPtr() As Short
      Get
        Return m_iStdPtr
      End Get
      Set(ByVal value As Short)
        m_iStdPtr = value
      End Set
    End Property
    Public Property eBreite() As Single
      Get
        Return m_eBreite
      End Get
      Set(ByVal value As Single)
        m_eBreite = value
      End Set
    End Property
    Public Property eDicke() As Single
      Get
        Return m_eDicke
      End Get
      Set(ByVal value As Single)
        m_eDicke = value
      End Set
    End Property
    Public Property iBemPtr() As Short
      Get
        Return m_iBemPtr
      End Get
      Set(ByVal value As Short)
        m_iBemPtr = value
      End Set
    End Property
    Public Property iPtrZP() As Short
      Get
        Return m_iPtrZP
      End Get
      Set(ByVal value As Short)
        m_iPtrZP = value
      End Set
    End Property
    Public Property eKopplL() As Single
      Get
        Return m_eKopplL
      End Get
      Set(ByVal value As Single)
        m_eKopplL = value
      End Set
    End Property
    Public Property eKopplR() As Single
      Get
        Return m_eKopplR
      End Get
      Set(ByVal value As Single)
        m_eKopplR = value
      End Set
    End Property
    ''' <summary>
    ''' The getter hands out the internal array itself, so a caller who changes an element changes
    ''' this instance. The setter copies instead of storing the caller's array, which keeps the
    ''' field at three elements. Example: assigning a Single(1) array (two elements) throws
    ''' ArgumentOutOfRangeException, while a Single(2) array is copied element by element.
    ''' </summary>
    Public Property eHobel() As Single()
      Get
        Return m_eHobel
      End Get
      Set(ByVal value As Single())
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        ElseIf (m_eHobel.Length <> value.Length) Then
          Throw New ArgumentOutOfRangeException("value")
        Else
          Array.Copy(value, m_eHobel, value.Length)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Unlike eHobel, the four collection setters keep the caller's reference, so later changes
    ''' made through that reference show up in this instance.
    ''' </summary>
    Public Property sLaengsProf() As FixedStringCollection
      Get
        Return m_sLaengsProf
      End Get
      Set(ByVal value As FixedStringCollection)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sLaengsProf = value
        End If
      End Set
    End Property
    Public Property sSkizze() As FixedStringCollection
      Get
        Return m_sSkizze
      End Get
      Set(ByVal value As FixedStringCollection)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sSkizze = value
        End If
      End Set
    End Property
    Public Property sPrgNr() As FixedStringCollection
      Get
        Return m_sPrgNr
      End Get
      Set(ByVal value As FixedStringCollection)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sPrgNr = value
        End If
      End Set
    End Property
    Public Property sKantForm() As FixedStringCollection
      Get
        Return m_sKantForm
      End Get
      Set(ByVal value As FixedStringCollection)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sKantForm = value
        End If
      End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Each value goes through the public setters, so a collection Clone that returned Nothing
    ''' would raise ArgumentNullException here.
    ''' </summary>
    Public Function Clone() As EvSystemteile Implements ISimpleCloneable(Of EvSystemteile).Clone
      Dim retValue As New EvSystemteile

      retValue.iIdx = Me.iIdx
      retValue.iTeilNr = Me.iTeilNr
      retValue.iKptr = Me.iKptr
      retValue.iStdPtr = Me.iStdPtr
      retValue.eBreite = Me.eBreite
      retValue.eDicke = Me.eDicke
      retValue.iBemPtr = Me.iBemPtr
      retValue.iPtrZP = Me.iPtrZP
      retValue.eKopplL = Me.eKopplL
      retValue.eKopplR = Me.eKopplR
      ' Copies into the new instance's own three-element array rather than assigning a reference,
      ' so changing an element of one object's eHobel leaves the other unaffected.
      Array.Copy(Me.eHobel, retValue.eHobel, Me.eHobel.Length)
      retValue.sLaengsProf = Me.sLaengsProf.Clone
      retValue.sSkizze = Me.sSkizze.Clone
      retValue.sPrgNr = Me.sPrgNr.Clone
      retValue.sKantForm = Me.sKantForm.Clone
      Return retValue
    End Function
#End Region

  End Class
End Namespace
