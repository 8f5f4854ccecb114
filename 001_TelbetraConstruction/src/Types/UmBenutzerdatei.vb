' Holds a fixed-layout record of seven fields and converts it to and from a byte array through
' ArchiveStream and Utility. Deserialize, SizeOf and Serialize handle sKey, sDaten, sRamdisk,
' sDaten2, sCursor, sDaten3 and sDaten4 in that order. A change to one of these lists has to be
' repeated in the others and in Clone. SizeOf sizes the stream that Serialize writes into. Version
' reports s_Version but is not part of the written bytes.
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Version: 1<br/>
''' Größe: 86 Byte
''' </summary>
Public NotInheritable Class UmBenutzerdatei

  Implements ISimpleCloneable(Of UmBenutzerdatei), ITransformable

#Region " Invariants "

  Private Const s_Version As Integer = 1

#End Region
#Region " Properties "

  ''' <summary>Key String vom Typ:<br/>
  ''' DRW Programm Typ Index Index Index Index<br/>
  ''' </summary>
  Public Property sKey() As Byte12
    Get
      Return Me.m_sKey
    End Get
    Set(ByVal value As Byte12)
      ' The setter rejects Nothing and the field starts as a new Byte12, so the key is set
      ' whenever Clone, SizeOf or Serialize reads it. The other object-typed properties follow the
      ' same rule, except the auto-property sCursor.
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sKey = value
    End Set
  End Property
  Private m_sKey As Byte12 = New Byte12

  ''' <summary>
  ''' dSumme;  iPosTeil; iAuschlag[6];  Seite<br/>
  ''' Pos.Nr; Anz.Teile;  Ausschl.Code;  i/a<br/>
  ''' </summary>
  Public Property sDaten() As Byte11
    Get
      Return Me.m_sDaten
    End Get
    Set(ByVal value As Byte11)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sDaten = value
    End Set
  End Property
  Private m_sDaten As Byte11 = New Byte11

  ''' <summary>Programm in Ramleiste</summary>
  Public Property sRamdisk() As Byte30
    Get
      Return Me.m_sRamdisk
    End Get
    Set(ByVal value As Byte30)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sRamdisk = value
    End Set
  End Property
  Private m_sRamdisk As Byte30 = New Byte30

  Public Property sDaten2() As Byte3
    Get
      Return Me.m_sDaten2
    End Get
    Set(ByVal value As Byte3)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sDaten2 = value
    End Set
  End Property
  Private m_sDaten2 As Byte3 = New Byte3

  ''' <summary>immer 4 , benötigt von AV2 !!</summary>
  Public Property sCursor() As Byte1 = New Byte1

  Public Property sDaten3() As Byte16
    Get
      Return Me.m_sDaten3
    End Get
    Set(ByVal value As Byte16)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sDaten3 = value
    End Set
  End Property
  Private m_sDaten3 As Byte16 = New Byte16

  Public Property sDaten4() As Byte3
    Get
      Return Me.m_sDaten4
    End Get
    Set(ByVal value As Byte3)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sDaten4 = value
    End Set
  End Property
  Private m_sDaten4 As Byte3 = New Byte3

#End Region
#Region " Construction "

  Public Sub New()
    ' Field initializers run as part of this constructor, giving every property its own new
    ' object.
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Erzeugt eine neue Instanz aus einem übergebenen Transformationsteil.
  ''' </summary>
  ''' <param name="transformation">Der Transformationsteil aus dem die Eigenschaftswerte
  ''' gewonnen werden (sollen).</param>
  Public Sub New(ByVal transformation As Byte())
    ' No Me.New() is needed here: there are no arrays to prepare, and the field initializers still
    ' run before Deserialize overwrites each property from the array.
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
      ' Reads must follow the Serialize order exactly; sCursor sits between sDaten2 and sDaten3 in
      ' the layout.
      Utility.Deserialize(a, sKey)
      Utility.Deserialize(a, sDaten)
      Utility.Deserialize(a, sRamdisk)
      Utility.Deserialize(a, sDaten2)
      Utility.Deserialize(a, sCursor)
      Utility.Deserialize(a, sDaten3)
      Utility.Deserialize(a, sDaten4)
    Finally
      a.Flush()
      a.Close()
    End Try

  End Sub

#End Region
#Region " ISimpleCloneable<UmBenutzerdatei> Members "

  Public Function Clone() As UmBenutzerdatei Implements ISimpleCloneable(Of UmBenutzerdatei).Clone
    ' Every field except sCursor is cloned; sCursor is assigned directly, so the copy and the
    ' source hold the same Byte1 object.
    Return New UmBenutzerdatei With {.sKey = sKey.Clone, .sDaten = sDaten.Clone, .sRamdisk = sRamdisk.Clone, .sDaten2 = sDaten2.Clone, _
                                     .sCursor = sCursor, .sDaten3 = sDaten3.Clone, .sDaten4 = sDaten4.Clone}
  End Function

#End Region
#Region " Overloads "

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    ' The sum matches the bytes Serialize writes and becomes the ArchiveStream size there.
    Return Utility.SizeOf(sKey) + Utility.SizeOf(sDaten) + Utility.SizeOf(sRamdisk) _
           + Utility.SizeOf(sDaten2) + Utility.SizeOf(sCursor) + Utility.SizeOf(sDaten3) + Utility.SizeOf(sDaten4)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize

    Dim a As New ArchiveStream(SizeOf)
    Dim t As Byte() = Nothing

    Try
      a.WriteBytes(Utility.Serialize(sKey))
      a.WriteBytes(Utility.Serialize(sDaten))
      a.WriteBytes(Utility.Serialize(sRamdisk))
      a.WriteBytes(Utility.Serialize(sDaten2))
      a.WriteBytes(Utility.Serialize(sCursor))
      a.WriteBytes(Utility.Serialize(sDaten3))
      a.WriteBytes(Utility.Serialize(sDaten4))

      t = a.ToArray
    Finally
      a.Flush()
      ' Close runs in Finally even if a write throws, and the exception still propagates to the
      ' caller.
      a.Close()
    End Try

    Return t

  End Function

#End Region

End Class
End Namespace
