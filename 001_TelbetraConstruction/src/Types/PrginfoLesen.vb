' Pairs two fixed strings, created with lengths 10 and 70, and moves them to and from a byte
' array. Serialize writes sKennung and then sDaten into an ArchiveStream sized by SizeOf.
' Deserialize, which the byte-array constructor also uses, reads them in that same order. Both
' setters rebuild a FixedString at the field's existing length instead of keeping the caller's
' object.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

Public NotInheritable Class PrginfoLesen
  Implements ISimpleCloneable(Of PrginfoLesen)
  Implements ITransformable

  Private m_sKennung As New FixedString(10)
  Property sKennung() As FixedString
    Get
      Return m_sKennung
    End Get
    Set(ByVal Value As FixedString)
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      ' m_sKennung.Length is read before the field is replaced, so the length set by the
      ' initializer carries over to each new value.
      m_sKennung = New FixedString(m_sKennung.Length, Value)
    End Set
  End Property

  Private m_sDaten As New FixedString(70)
  Property sDaten() As FixedString
    Get
      Return m_sDaten
    End Get
    Set(ByVal Value As FixedString)
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      m_sDaten = New FixedString(m_sDaten.Length, Value)
    End Set
  End Property

#Region "Methods (4)"

  Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
    Dim ar As ArchiveStream = New ArchiveStream(transformation)
    Try
      ' Reads in the same order Serialize writes; swapping these two lines would exchange the
      ' bytes of the two strings.
      Utility.Deserialize(ar, sKennung)
      Utility.Deserialize(ar, sDaten)
    Finally
      ar.Flush()
      ar.Close()
    End Try
  End Sub

  Public Overloads Function Clone() As PrginfoLesen Implements ISimpleCloneable(Of PrginfoLesen).Clone
    ' Each value is cloned and then rebuilt by its setter, so the copy shares no FixedString with
    ' Me.
    Return New PrginfoLesen() With {.sKennung = Me.sKennung.Clone(), .sDaten = Me.sDaten.Clone()}
  End Function

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Return 0 _
      + Utility.SizeOf(sKennung) _
      + Utility.SizeOf(sDaten)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    Dim ar As ArchiveStream = New ArchiveStream(SizeOf())
    Dim result As Byte() = Nothing
    Try
      ar.WriteBytes(Utility.Serialize(sKennung))
      ar.WriteBytes(Utility.Serialize(sDaten))
      result = ar.ToArray()
    Finally
      ' Runs whether or not a write fails. On failure the exception propagates and no array is
      ' returned.
      ar.Flush()
      ar.Close()
    End Try
    Return result
  End Function

#End Region

#Region "Constructors (2)"

  Public Sub New()
  End Sub

  Public Sub New(ByVal transformation() As Byte)
    Deserialize(transformation)
  End Sub

#End Region

#Region "Constants (1)"

  ''' <summary>
  ''' Reported through ITransformable.Version. Serialize does not write it into the byte array.
  ''' </summary>
  Private Const s_Version As Integer = 1

#End Region

#Region "Properties (1)"

  ReadOnly Property Version() As Integer Implements ITransformable.Version
    Get
      Return PrginfoLesen.s_Version
    End Get
  End Property

#End Region

End Class

End Namespace
