' Holds one fixed-layout record of four fields and converts it to and from a byte array through
' ArchiveStream and the Utility helpers. Serialize writes sWas, iIdx, iBedingNr and sBerechnetAus
' in that order into a stream sized by SizeOf. Deserialize reads them back in the same order, so
' these three lists must change together. Clone gives a copy that shares no field object with the
' source. Version reports the constant s_Version, which Serialize does not write into the output.
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMBerechneteMasse

  Implements ISimpleCloneable(Of UMBerechneteMasse), ITransformable

#Region " Invariants "

  Private Const s_Version As Integer = 1

#End Region
#Region " Properties "

  Public Property sWas() As Byte

  ''' <summary>
  ''' zu welcher Abm wird dieser Wert gehören ?
  ''' </summary>
  Public Property iIdx() As Byte2
    Get
      Return Me.m_iIdx
    End Get
    Set(ByVal value As Byte2)
      ' The backing field starts as a new Byte2 and this check blocks Nothing, so Clone, SizeOf
      ' and Serialize can dereference iIdx without a null test.
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_iIdx = value
    End Set
  End Property
  Private m_iIdx As Byte2 = New Byte2

  ''' <summary>
  ''' WI o codes, zu welcher Bedingung ist dieser Wert zuzuordnen ?
  ''' </summary>
  Public Property iBedingNr() As Byte2
    Get
      Return Me.m_iBedingNr
    End Get
    Set(ByVal value As Byte2)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_iBedingNr = value
    End Set
  End Property
  Private m_iBedingNr As Byte2 = New Byte2

  ''' <summary>
  ''' Variablenname der Ableitung oder Dxxx der DXF-Spielraumdatei
  ''' anchtung, nur 48 Bytes im Da,
  ''' das Kz wird als Längen der folgenden Zeichen interpretiert
  ''' </summary>
  Public Property sBerechnetAus() As Byte49
    Get
      Return Me.m_sBerechnetAus
    End Get
    Set(ByVal value As Byte49)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sBerechnetAus = value
    End Set
  End Property
  Private m_sBerechnetAus As Byte49 = New Byte49

#End Region
#Region " Construction "

  Public Sub New()
    ' default
  End Sub

  ''' <summary>
  ''' Field initializers still run in this constructor, so every field holds an object before
  ''' Deserialize overwrites it from the array.
  ''' </summary>
  Public Sub New(ByVal transformation As Byte())
    Deserialize(transformation)
  End Sub

#End Region
#Region " ITransformable Members "

  Public ReadOnly Property Version() As Integer Implements ITransformable.Version
    Get
      Return s_Version
    End Get
  End Property

  Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

    Dim a As New ArchiveStream(transformation)

    Try
      ' The read order mirrors Serialize; reading fields in another order would assign bytes to
      ' the wrong properties.
      Utility.Deserialize(Of Byte)(a, sWas)
      Utility.Deserialize(a, iIdx)
      Utility.Deserialize(a, iBedingNr)
      Utility.Deserialize(a, sBerechnetAus)
    Finally
      ' Finally closes the stream even when a read fails, and the exception still reaches the
      ' caller.
      a.Flush()
      a.Close()
    End Try

  End Sub

#End Region
#Region " ISimpleCloneable<UMBerechneteMasse> Members "

  Public Function Clone() As UMBerechneteMasse Implements ISimpleCloneable(Of UMBerechneteMasse).Clone

    Return New UMBerechneteMasse With {
             .sWas = sWas, _
             .iIdx = iIdx.Clone, _
             .iBedingNr = iBedingNr.Clone, _
             .sBerechnetAus = sBerechnetAus.Clone}

  End Function

#End Region
#Region " Overloads "

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    ' The sum is the record length that Serialize passes to ArchiveStream as its size.
    Return Utility.SizeOf(Of Byte)(sWas) + Utility.SizeOf(iIdx) + Utility.SizeOf(iBedingNr) + Utility.SizeOf(sBerechnetAus)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize

    Dim a As New ArchiveStream(SizeOf)
    Dim t As Byte() = Nothing

    Try
      a.WriteBytes(Utility.Serialize(Of Byte)(sWas))
      a.WriteBytes(Utility.Serialize(iIdx))
      a.WriteBytes(Utility.Serialize(iBedingNr))
      a.WriteBytes(Utility.Serialize(sBerechnetAus))

      t = a.ToArray
    Finally
      a.Flush()
      a.Close()
    End Try

    Return t

  End Function

#End Region

End Class
End Namespace
