' Holds a Char, two Shorts and three arrays of three elements each, with Clone for an independent
' copy and ITransformable members for conversion to and from bytes. Both constructors create the
' ReadOnly arrays, because they can only be assigned there and the array setters compare lengths
' against them. The byte-array constructor then hands over to Deserialize. Deserialize, SizeOf and
' Serialize all walk kz, ptr, tnr, x, y and knr in the same order.
Imports System.IO
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
  ' <summary>
  ' entspricht der Datei zkverb.bld
  ' Führt eine Liste von Verbindungskennungen für den Kopfverbinder
  ' Kennung: Konstruktionstyp, 1_Element, 1_Flügel oder Profiltypnr.
  ' </summary>
  Public NotInheritable Class Tzkverbindung
    Implements ISimpleCloneable(Of Tzkverbindung),
               ITransformable

#Region "Constants"

    Private Const s_Version As Integer = 1

#End Region

#Region "Member Variables"

    Private m_kz As Char
    Private m_ptr As Short
    Private ReadOnly m_tnr As Short()
    Private ReadOnly m_x As Single()
    Private ReadOnly m_y As Single()
    Private m_knr As Short

#End Region

#Region "Constructor"

    Public Sub New()
      ' New Short(2) and New Single(2) give three elements each, which is the length every array
      ' setter and Clone expects.
      m_tnr = New Short(2) {}
      m_x = New Single(2) {}
      m_y = New Single(2) {}
      Utility.Initialize(m_tnr, 0S)
      Utility.Initialize(m_x, 0.0F)
      Utility.Initialize(m_y, 0.0F)
    End Sub

    Public Sub New(ByVal transformation As Byte())
      ' The arrays must exist before Deserialize runs. The array setters read m_tnr.Length,
      ' m_x.Length and m_y.Length, which would fail on Nothing if values are assigned through
      ' them.
      m_tnr = New Short(2) {}
      m_x = New Single(2) {}
      m_y = New Single(2) {}
      Deserialize(transformation)
    End Sub

#End Region

#Region "Properties"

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

    Public Property tnr() As Short()
      Get
        Return m_tnr
      End Get
      Set(ByVal value As Short())
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Accepts only three values and copies them into the existing array, so the reference the
        ' getter returns stays the same for the object's lifetime.
        If (m_tnr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, m_tnr, value.Length)
      End Set
    End Property

    Public Property x() As Single()
      Get
        Return m_x
      End Get
      Set(ByVal value As Single())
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

    Public Property knr() As Short
      Get
        Return m_knr
      End Get
      Set(ByVal value As Short)
        m_knr = value
      End Set
    End Property

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

#End Region

#Region "Public Methods - ITransformable"

    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
      Dim file As New ArchiveStream(transformation)
      Try
        ' The read order must match Serialize exactly. The array fields are ReadOnly, so after
        ' reading, the object still holds the arrays allocated by the constructor.
        Utility.Deserialize(file, kz)
        Utility.Deserialize(file, ptr)
        Utility.Deserialize(file, tnr)
        Utility.Deserialize(file, x)
        Utility.Deserialize(file, y)
        Utility.Deserialize(file, knr)
      Finally
        ' Closes the stream on success and on failure alike.
        file.Flush()
        file.Close()
      End Try
    End Sub

#End Region

#Region "Public Methods - ISimpleCloneable"

    Public Function Clone() As Tzkverbindung Implements ISimpleCloneable(Of Tzkverbindung).Clone
      Dim clone_ As New Tzkverbindung()
      clone_.kz = kz
      clone_.ptr = ptr
      ' Each array is copied into the clone's own arrays, so the copy shares no array with this
      ' object.
      Array.Copy(tnr, clone_.tnr, tnr.Length)
      Array.Copy(x, clone_.x, x.Length)
      Array.Copy(y, clone_.y, y.Length)
      clone_.knr = knr
      Return clone_
    End Function

#End Region

#Region "Public Methods - ITransformable"

    ''' <summary>
    ''' Sums the same six members that Serialize writes, including the three arrays, and the result
    ''' is passed to the ArchiveStream constructor in Serialize.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Return 0 _
           + Utility.SizeOf(kz) _
           + Utility.SizeOf(ptr) _
           + Utility.SizeOf(tnr) _
           + Utility.SizeOf(x) _
           + Utility.SizeOf(y) _
           + Utility.SizeOf(knr)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim file As New ArchiveStream(SizeOf)
      Dim transformation As Byte() = Nothing
      Try
        file.WriteBytes(Utility.Serialize(kz))
        file.WriteBytes(Utility.Serialize(ptr))
        file.WriteBytes(Utility.Serialize(tnr))
        file.WriteBytes(Utility.Serialize(x))
        file.WriteBytes(Utility.Serialize(y))
        file.WriteBytes(Utility.Serialize(knr))
        ' Taken before the Finally block closes the stream. If any write throws, the exception
        ' propagates and nothing is returned.
        transformation = file.ToArray()
      Finally
        file.Flush()
        file.Close()
      End Try
      Return transformation
    End Function

#End Region

  End Class
End Namespace
