' Holds one record made of a Char, several Short values and two coordinate arrays x and y with
' three elements each, and offers a Clone that yields an independent copy. The constructor creates
' both arrays once. Because they are ReadOnly, the x and y setters copy values into them rather
' than replacing them, so their length stays three for the object's lifetime.
Imports Telbetra.Framework

Namespace Types
  Public NotInheritable Class Tzverbindung
    Implements ISimpleCloneable(Of Tzverbindung)

    Private m_kz As Char
    Private m_ptr As Short
    Private m_snr As Short
    Private ReadOnly m_x As Single()
    Private ReadOnly m_y As Single()
    Private m_iNr As Short
    Private m_iKnr As Short
    Private m_erlaubt As Short

    Public Sub New()
      ' New Single(2) gives indices 0 to 2, so each array holds three elements, and the setters
      ' and Clone rely on that length.
      m_x = New Single(2) {}
      m_y = New Single(2) {}
      Utility.Initialize(m_x, 0.0F)
      Utility.Initialize(m_y, 0.0F)
    End Sub

    Public Property kz() As Char
      Get
        Return m_kz
      End Get
      Set(ByVal value As Char)
        m_kz = value
      End Set
    End Property

    Public Property ptr() As Short
      Get
        Return m_ptr
      End Get
      Set(ByVal value As Short)
        m_ptr = value
      End Set
    End Property

    Public Property snr() As Short
      Get
        Return m_snr
      End Get
      Set(ByVal value As Short)
        m_snr = value
      End Set
    End Property

    Public Property x() As Single()
      Get
        Return m_x
      End Get
      Set(ByVal value As Single())
        ' Only an array of the current length is accepted. A three-element array is copied element
        ' by element, while a four-element one throws ArgumentOutOfRangeException. The getter
        ' hands out the internal array, so callers can also change single elements in place.
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        If (m_x.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_x, value.Length)
      End Set
    End Property

    Public Property y() As Single()
      Get
        Return m_y
      End Get
      Set(ByVal value As Single())
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        If (m_y.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_y, value.Length)
      End Set
    End Property

    Public Property iNr() As Short
      Get
        Return m_iNr
      End Get
      Set(ByVal value As Short)
        m_iNr = value
      End Set
    End Property

    Public Property iKnr() As Short
      Get
        Return m_iKnr
      End Get
      Set(ByVal value As Short)
        m_iKnr = value
      End Set
    End Property

    Public Property erlaubt() As Short
      Get
        Return m_erlaubt
      End Get
      Set(ByVal value As Short)
        m_erlaubt = value
      End Set
    End Property

    Public Function Clone() As Tzverbindung Implements ISimpleCloneable(Of Tzverbindung).Clone
      Dim clone_ As New Tzverbindung()
      clone_.kz = kz
      clone_.ptr = ptr
      clone_.snr = snr
      ' Copies into the arrays that the new instance created for itself, so the clone shares no
      ' array with this object.
      Array.Copy(x, clone_.x, x.Length)
      Array.Copy(y, clone_.y, y.Length)
      clone_.iNr = iNr
      clone_.iKnr = iKnr
      clone_.erlaubt = erlaubt
      Return clone_
    End Function

  End Class
End Namespace
