' Stores three Int16 and five Byte values and converts them to and from a byte array with the same
' ITransformable pattern as the other types here. SizeOf, Serialize and Deserialize each walk the
' fields in one fixed order: iPtr, iStdPtr, iAusfNr, then yNr, yLage, yLageLR, yWas and
' yLieferForm. The byte layout depends on that order. Clone copies all eight values into a new
' instance.
Imports Telbetra.Framework.IO

Namespace Types

Public NotInheritable Class ProfilInfoDichtungEA
  Implements ISimpleCloneable(Of ProfilInfoDichtungEA)
  Implements ITransformable

  Property iPtr() As Int16

  Property iStdPtr() As Int16

  Property iAusfNr() As Int16

  Property yNr() As [Byte]

  Property yLage() As [Byte]

  Property yLageLR() As [Byte]

  Property yWas() As [Byte]

  Property yLieferForm() As [Byte]

#Region "Methods (4)"

  Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
    Dim ar As ArchiveStream = New ArchiveStream(transformation)
    Try
      ' Must stay in step with Serialize, because the bytes carry no field names and position
      ' alone decides which property a value lands in.
      Utility.Deserialize(ar, iPtr)
      Utility.Deserialize(ar, iStdPtr)
      Utility.Deserialize(ar, iAusfNr)
      Utility.Deserialize(ar, yNr)
      Utility.Deserialize(ar, yLage)
      Utility.Deserialize(ar, yLageLR)
      Utility.Deserialize(ar, yWas)
      Utility.Deserialize(ar, yLieferForm)
    Finally
      ar.Flush()
      ar.Close()
    End Try
  End Sub

  Public Overloads Function Clone() As ProfilInfoDichtungEA Implements ISimpleCloneable(Of ProfilInfoDichtungEA).Clone
    ' Every field is a value type, so copying through the initializer yields an independent
    ' instance.
    Return New ProfilInfoDichtungEA() With _
  {.iPtr = Me.iPtr, _
  .iStdPtr = Me.iStdPtr, _
  .iAusfNr = Me.iAusfNr, _
  .yNr = Me.yNr, _
  .yLage = Me.yLage, _
  .yLageLR = Me.yLageLR, _
  .yWas = Me.yWas, _
  .yLieferForm = Me.yLieferForm}
  End Function

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    ' Starts at 0 and adds each field's size from Utility; the total becomes the capacity of the
    ' ArchiveStream in Serialize.
    Return 0 _
      + Utility.SizeOf(iPtr) _
      + Utility.SizeOf(iStdPtr) _
      + Utility.SizeOf(iAusfNr) _
      + Utility.SizeOf(yNr) _
      + Utility.SizeOf(yLage) _
      + Utility.SizeOf(yLageLR) _
      + Utility.SizeOf(yWas) _
      + Utility.SizeOf(yLieferForm)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    Dim ar As ArchiveStream = New ArchiveStream(SizeOf())
    Dim result As Byte() = Nothing
    Try
      ar.WriteBytes(Utility.Serialize(iPtr))
      ar.WriteBytes(Utility.Serialize(iStdPtr))
      ar.WriteBytes(Utility.Serialize(iAusfNr))
      ar.WriteBytes(Utility.Serialize(yNr))
      ar.WriteBytes(Utility.Serialize(yLage))
      ar.WriteBytes(Utility.Serialize(yLageLR))
      ar.WriteBytes(Utility.Serialize(yWas))
      ar.WriteBytes(Utility.Serialize(yLieferForm))
      result = ar.ToArray()
    Finally
      ' Flush and Close run even when a write throws, so the stream is closed before the exception
      ' leaves the method.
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
  ''' Reported through ITransformable.Version and not part of the serialized bytes.
  ''' </summary>
  Private Const s_Version As Integer = 1

#End Region

#Region "Properties (1)"

  ReadOnly Property Version() As Integer Implements ITransformable.Version
    Get
      Return ProfilInfoDichtungEA.s_Version
    End Get
  End Property

#End Region

End Class

End Namespace
