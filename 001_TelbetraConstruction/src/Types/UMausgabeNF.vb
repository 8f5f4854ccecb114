' Wraps one UMnutfalzAusw entry behind the one-field marker sKz and converts the pair to and from
' a byte array. Both directions handle sKz first and tNF second. SizeOf adds the two parts to size
' the stream in Serialize, and Clone copies both.
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Nutfalzanteil für die Ausgabe (transient)
''' </summary>
Public NotInheritable Class UMausgabeNF

  Implements ISimpleCloneable(Of UMausgabeNF), ITransformable

#Region " Invariants "

  Private Const s_Version As Integer = 1

#End Region
#Region " Properties "

  ''' <summary>Dummy-Kz Nutfalzbeschreibung</summary>
  Public Property sKz() As Byte1 = New Byte1

  Public Property tNF() As UMnutfalzAusw
    Get
      Return Me.m_tNF
    End Get
    Set(ByVal value As UMnutfalzAusw)
      ' Nothing is rejected so that Clone, SizeOf and Serialize can use tNF directly; sKz is an
      ' auto-property without this check.
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_tNF = value
    End Set
  End Property
  Private m_tNF As UMnutfalzAusw = New UMnutfalzAusw

#End Region
#Region " Construction "

  Public Sub New()
    ' -- default --
  End Sub

  ''' <summary>
  ''' Field initializers run here too, so sKz and tNF exist before Deserialize fills them.
  ''' </summary>
  Public Sub New(ByVal transformation As Byte())
    Me.Deserialize(transformation)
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
      Utility.Deserialize(a, sKz)
      Utility.Deserialize(a, tNF)
    Finally
      a.Flush()
      a.Close()
    End Try

  End Sub

#End Region
#Region " ISimpleCloneable<UMausgabeNF> Members "

  Public Function Clone() As UMausgabeNF Implements ISimpleCloneable(Of UMausgabeNF).Clone
    ' Both parts are cloned, so the copy and the source share no objects.
    Return New UMausgabeNF With {.sKz = sKz.Clone, .tNF = tNF.Clone}
  End Function

#End Region
#Region " Overloads "

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Return Utility.SizeOf(sKz) + Utility.SizeOf(tNF)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize

    Dim a As New ArchiveStream(SizeOf)
    Dim t As Byte() = Nothing

    Try
      a.WriteBytes(Utility.Serialize(sKz))
      a.WriteBytes(Utility.Serialize(tNF))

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
