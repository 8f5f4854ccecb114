' Holds one record of two flags, several Short codes, a seven-element Short array and a string,
' with a Clone that copies everything into a fresh instance. The array is created once in the
' constructor and kept by ReadOnly, so the iId setter only copies values in. sProfilvariante
' starts as String.Empty and refuses Nothing.
Imports Telbetra.Framework

Namespace Types
  Public NotInheritable Class TZusatzZumProfilIndex
    Implements ISimpleCloneable(Of TZusatzZumProfilIndex)

    Private m_bBelegt As Boolean
    Private m_bZugeordnet As Boolean
    Private m_iWas As Short
    Private ReadOnly m_iId As Short()
    Private m_iIdx As Short
    Private m_iZptr As Short
    Private m_iWptr As Short
    Private m_sProfilvariante As String

    Public Sub New()
      ' New Short(6) allocates indices 0 to 6, which is seven elements, so an iId assignment must
      ' supply exactly seven values.
      m_iId = New Short(6) {}
      m_sProfilvariante = String.Empty
      Utility.Initialize(m_iId, 0S)
    End Sub

    Public Property bBelegt() As Boolean
      Get
        Return m_bBelegt
      End Get
      Set(ByVal value As Boolean)
        m_bBelegt = value
      End Set
    End Property

    Public Property bZugeordnet() As Boolean
      Get
        Return m_bZugeordnet
      End Get
      Set(ByVal value As Boolean)
        m_bZugeordnet = value
      End Set
    End Property

    Public Property iWas() As Short
      Get
        Return m_iWas
      End Get
      Set(ByVal value As Short)
        m_iWas = value
      End Set
    End Property

    Public Property iId() As Short()
      Get
        Return m_iId
      End Get
      Set(ByVal value As Short())
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' A wrong length, for example six or eight values, throws ArgumentOutOfRangeException
        ' before anything is copied, so the stored values stay unchanged.
        If (m_iId.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_iId, value.Length)
      End Set
    End Property

    Public Property iIdx() As Short
      Get
        Return m_iIdx
      End Get
      Set(ByVal value As Short)
        m_iIdx = value
      End Set
    End Property

    Public Property iZptr() As Short
      Get
        Return m_iZptr
      End Get
      Set(ByVal value As Short)
        m_iZptr = value
      End Set
    End Property

    Public Property iWptr() As Short
      Get
        Return m_iWptr
      End Get
      Set(ByVal value As Short)
        m_iWptr = value
      End Set
    End Property

    Public Property sProfilvariante() As String
      Get
        Return m_sProfilvariante
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sProfilvariante = value
      End Set
    End Property

    Public Function Clone() As TZusatzZumProfilIndex Implements ISimpleCloneable(Of TZusatzZumProfilIndex).Clone
      Dim clone_ As New TZusatzZumProfilIndex()
      clone_.bBelegt = bBelegt
      clone_.bZugeordnet = bZugeordnet
      clone_.iWas = iWas
      ' Copies the seven values into the clone's own array, so changing an element of one object's
      ' iId does not touch the other.
      Array.Copy(iId, clone_.iId, iId.Length)
      clone_.iIdx = iIdx
      clone_.iZptr = iZptr
      clone_.iWptr = iWptr
      clone_.sProfilvariante = sProfilvariante
      Return clone_
    End Function

  End Class
End Namespace
