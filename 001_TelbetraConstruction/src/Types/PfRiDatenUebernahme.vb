' Holds one Int16 and two three-element arrays, one Boolean and one Byte, and converts them to and
' from a byte array through ITransformable. Serialize sizes an ArchiveStream with SizeOf and
' writes iStdPtr, bAnlNurFib and yIdxFaKz in that order. Deserialize reads them back in the same
' order, so SizeOf, Serialize and Deserialize must be changed together. The array properties keep
' the same backing arrays for the object's lifetime: setters copy elements in and getters hand out
' the live array. Clone builds a fresh instance and copies the elements, so a copy shares no array
' with its source.
Imports Telbetra.Framework.IO

Namespace Types

Public NotInheritable Class PfRiDatenUebernahme
  Implements ISimpleCloneable(Of PfRiDatenUebernahme)
  Implements ITransformable

  Property iStdPtr() As Int16

  ''' <summary>
  ''' Declared 0 To 2, so the array has three elements, and the setter below accepts only arrays of
  ''' exactly that length.
  ''' </summary>
  Private m_bAnlNurFib(0 To 2) As Boolean
  Property bAnlNurFib() As Boolean()
    Get
      Return m_bAnlNurFib
    End Get
    Set(ByVal Value As Boolean())
      ' A null or wrong-length value throws before anything is copied, so the stored array is
      ' never partly overwritten.
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_bAnlNurFib.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_bAnlNurFib, Value.Length)
    End Set
  End Property

  Private m_yIdxFaKz(0 To 2) As [Byte]
  Property yIdxFaKz() As [Byte]()
    Get
      Return m_yIdxFaKz
    End Get
    Set(ByVal Value As [Byte]())
      If Value Is Nothing Then Throw New ArgumentNullException("value") : Exit Property
      If (m_yIdxFaKz.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value") : Exit Property

      Array.Copy(Value, m_yIdxFaKz, Value.Length)
    End Set
  End Property

#Region "Methods (4)"

  Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
    Dim ar As ArchiveStream = New ArchiveStream(transformation)
    Try
      ' The read order must match the write order in Serialize, or later properties pick up
      ' another field's bytes.
      Utility.Deserialize(ar, iStdPtr)
      Utility.Deserialize(ar, bAnlNurFib)
      Utility.Deserialize(ar, yIdxFaKz)
    Finally
      ar.Flush()
      ar.Close()
    End Try
  End Sub

  Public Overloads Function Clone() As PfRiDatenUebernahme Implements ISimpleCloneable(Of PfRiDatenUebernahme).Clone
    Dim result As PfRiDatenUebernahme = New PfRiDatenUebernahme()

    With result
      .iStdPtr = Me.iStdPtr
      ' The getter on result returns that instance's own backing array, so Array.Copy fills it
      ' directly and Me's array is not shared.
      Array.Copy(bAnlNurFib, .bAnlNurFib, bAnlNurFib.Length)
      Array.Copy(yIdxFaKz, .yIdxFaKz, yIdxFaKz.Length)
    End With

    Return result
  End Function

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Return 0 _
      + Utility.SizeOf(iStdPtr) _
      + Utility.SizeOf(bAnlNurFib) _
      + Utility.SizeOf(yIdxFaKz)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    ' The stream is created with the size from SizeOf, so a new field must be added to SizeOf as
    ' well as written here.
    Dim ar As ArchiveStream = New ArchiveStream(SizeOf())
    Dim result As Byte() = Nothing
    Try
      ar.WriteBytes(Utility.Serialize(iStdPtr))
      ar.WriteBytes(Utility.Serialize(bAnlNurFib))
      ar.WriteBytes(Utility.Serialize(yIdxFaKz))
      result = ar.ToArray()
    Finally
      ar.Flush()
      ar.Close()
    End Try
    Return result
  End Function

#End Region

#Region "Constructors (2)"

  Public Sub New()
    Utility.Initialize(bAnlNurFib, False)
    Utility.Initialize(yIdxFaKz, CByte(0))
  End Sub

  Public Sub New(ByVal transformation() As Byte)
    Deserialize(transformation)
  End Sub

#End Region

#Region "Constants (1)"

  Private Const s_Version As Integer = 1

#End Region

#Region "Properties (1)"

  ReadOnly Property Version() As Integer Implements ITransformable.Version
    Get
      Return PfRiDatenUebernahme.s_Version
    End Get
  End Property

#End Region

End Class

End Namespace
