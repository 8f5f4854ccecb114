' Holds two Int16 and four Char fields and converts them to and from bytes. SizeOf adds up the
' per-field sizes from Utility. Serialize writes ecknr, typ, vb, zwischen, abfrage and sitz in
' that order into a stream of that size. Deserialize reads them back in the same order, so adding
' a field means changing all three methods as well as Clone.
Imports Telbetra.Framework.IO

Namespace Types

Public NotInheritable Class ProfilEcke
  Implements ISimpleCloneable(Of ProfilEcke)
  Implements ITransformable

  Property ecknr() As Int16

  Property typ() As Int16

  Property vb() As [Char]

  Property zwischen() As [Char]

  Property abfrage() As [Char]

  Property sitz() As [Char]

#Region "Methods (4)"

  Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
    Dim ar As ArchiveStream = New ArchiveStream(transformation)
    Try
      ' The reads follow the sequence Serialize writes, so swapping two lines would, for example,
      ' put typ's bytes into ecknr.
      Utility.Deserialize(ar, ecknr)
      Utility.Deserialize(ar, typ)
      Utility.Deserialize(ar, vb)
      Utility.Deserialize(ar, zwischen)
      Utility.Deserialize(ar, abfrage)
      Utility.Deserialize(ar, sitz)
    Finally
      ar.Flush()
      ar.Close()
    End Try
  End Sub

  Public Overloads Function Clone() As ProfilEcke Implements ISimpleCloneable(Of ProfilEcke).Clone
    ' All six fields are value types, so copying them through the initializer gives a fully
    ' independent object.
    Return New ProfilEcke() With {.ecknr = Me.ecknr, .typ = Me.typ, .vb = Me.vb, .zwischen = Me.zwischen, .abfrage = Me.abfrage, .sitz = Me.sitz}
  End Function

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Return 0 _
      + Utility.SizeOf(ecknr) _
      + Utility.SizeOf(typ) _
      + Utility.SizeOf(vb) _
      + Utility.SizeOf(zwischen) _
      + Utility.SizeOf(abfrage) _
      + Utility.SizeOf(sitz)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    ' SizeOf is taken before any write, so the stream is created at its final length.
    Dim ar As ArchiveStream = New ArchiveStream(SizeOf())
    Dim result As Byte() = Nothing
    Try
      ar.WriteBytes(Utility.Serialize(ecknr))
      ar.WriteBytes(Utility.Serialize(typ))
      ar.WriteBytes(Utility.Serialize(vb))
      ar.WriteBytes(Utility.Serialize(zwischen))
      ar.WriteBytes(Utility.Serialize(abfrage))
      ar.WriteBytes(Utility.Serialize(sitz))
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
  End Sub

  ''' <summary>
  ''' Builds the instance straight from bytes produced by Serialize, in place of a separate
  ''' Deserialize call.
  ''' </summary>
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
      Return ProfilEcke.s_Version
    End Get
  End Property

#End Region

End Class

End Namespace
