' Holds a flat record of 17 fields, six single bytes and eleven fixed-size objects, and moves it
' to and from a byte array through ArchiveStream and the Utility helpers. Deserialize, SizeOf and
' Serialize visit the fields in one fixed order, from ebene to sEigenWert, and that order forms
' the byte layout. A field that is added or moved must therefore be changed in all three and in
' Clone. There are no array fields, so the parameterless constructor has nothing to prepare, and
' Clone can build its copy with an object initializer.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
#Region " UMflgzusatzprofil "
  Public NotInheritable Class UMflgzusatzprofil : Implements ISimpleCloneable(Of UMflgzusatzprofil), ITransformable
#Region " Constants "
    Private Const s_Version As Integer = 1
#End Region

#Region " Attributes "
    ''' <summary>
    ''' Byte fields start at 0. The object fields below start as new instances, so SizeOf, Serialize
    ''' and Clone find a non-Nothing value in each of them even on a freshly created object.
    ''' </summary>
    Private m_ebene As Byte
    Private m_rang As Byte
    Private m_profart As Byte
    Private m_profnr As New Byte11
    Private m_formel As New Byte30
    Private m_sKz As Byte
    Private m_iEinheitenNr As New Byte2
    Private m_yWinkel As Byte
    Private m_yLage As Byte
    Private m_eBreite As New Byte4
    Private m_sFormelErw As New Byte70
    Private m_iLieferArt As New Byte2
    Private m_sProfilErw As New Byte9
    Private m_sProfilVariante As New Byte20
    Private m_sEigenKey As New Byte20
    Private m_iOperator As New Byte2
    Private m_sEigenWert As New Byte20
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Initialisiert ein neues Objekt vom Typ <see cref="UMflgzusatzprofil"/>.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Initialisiert ein neues Objekt vom Typ <see cref="UMflgzusatzprofil"/>.
    ''' </summary>
    ''' <param name="transformation"></param>
    Public Sub New(ByVal transformation() As Byte)
      ' Reads over the instances created by the field initializers. No length or version check is
      ' made first.
      Deserialize(transformation)
    End Sub
#End Region

#Region "Eigenschaft: ebene"
    Public Property ebene() As Byte
      Get
        Return m_ebene
      End Get
      Set(ByVal value As Byte)
        ' Byte properties accept any value from 0 to 255 and perform no checks.
        m_ebene = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: rang"
    Public Property rang() As Byte
      Get
        Return m_rang
      End Get
      Set(ByVal value As Byte)
        m_rang = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: profart"
    Public Property profart() As Byte
      Get
        Return m_profart
      End Get
      Set(ByVal value As Byte)
        m_profart = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: profnr"
    Public Property profnr() As Byte11
      Get
        Return m_profnr
      End Get
      Set(ByVal value As Byte11)
        ' Object setters refuse Nothing because SizeOf, Serialize and Clone call into each field
        ' without a check. Any other instance is stored as the same reference, not copied.
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_profnr = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: formel"
    Public Property formel() As Byte30
      Get
        Return m_formel
      End Get
      Set(ByVal value As Byte30)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_formel = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sKz"
    Public Property sKz() As Byte
      Get
        Return m_sKz
      End Get
      Set(ByVal value As Byte)
        m_sKz = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: iEinheitenNr"
    Public Property iEinheitenNr() As Byte2
      Get
        Return m_iEinheitenNr
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iEinheitenNr = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: yWinkel"
    Public Property yWinkel() As Byte
      Get
        Return m_yWinkel
      End Get
      Set(ByVal value As Byte)
        m_yWinkel = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: yLage"
    Public Property yLage() As Byte
      Get
        Return m_yLage
      End Get
      Set(ByVal value As Byte)
        m_yLage = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: eBreite"
    Public Property eBreite() As Byte4
      Get
        Return m_eBreite
      End Get
      Set(ByVal value As Byte4)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_eBreite = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sFormelErw"
    Public Property sFormelErw() As Byte70
      Get
        Return m_sFormelErw
      End Get
      Set(ByVal value As Byte70)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sFormelErw = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: iLieferArt"
    Public Property iLieferArt() As Byte2
      Get
        Return m_iLieferArt
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iLieferArt = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sProfilErw"
    Public Property sProfilErw() As Byte9
      Get
        Return m_sProfilErw
      End Get
      Set(ByVal value As Byte9)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sProfilErw = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sProfilVariante"
    Public Property sProfilVariante() As Byte20
      Get
        Return m_sProfilVariante
      End Get
      Set(ByVal value As Byte20)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sProfilVariante = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sEigenKey"
    Public Property sEigenKey() As Byte20
      Get
        Return m_sEigenKey
      End Get
      Set(ByVal value As Byte20)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sEigenKey = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: iOperator"
    Public Property iOperator() As Byte2
      Get
        Return m_iOperator
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iOperator = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sEigenWert"
    Public Property sEigenWert() As Byte20
      Get
        Return m_sEigenWert
      End Get
      Set(ByVal value As Byte20)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sEigenWert = value
      End Set
    End Property
#End Region


#Region " Implementation of ITransformable "
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        ' Returns the constant 1. The byte layout neither contains nor checks this value.
        Return s_Version
      End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

      ' The buffer is read as a single layout with no optional part, so its bytes must follow the
      ' field order below exactly.
      Dim stream As New ArchiveStream(transformation)
      Try
        ' The order here must match Serialize and SizeOf. A mismatch would shift every later field
        ' onto the wrong bytes.
        Utility.Deserialize(stream, ebene)
        Utility.Deserialize(stream, rang)
        Utility.Deserialize(stream, profart)
        Utility.Deserialize(stream, profnr)
        Utility.Deserialize(stream, formel)
        Utility.Deserialize(stream, sKz)
        Utility.Deserialize(stream, iEinheitenNr)
        Utility.Deserialize(stream, yWinkel)
        Utility.Deserialize(stream, yLage)
        Utility.Deserialize(stream, eBreite)
        Utility.Deserialize(stream, sFormelErw)
        Utility.Deserialize(stream, iLieferArt)
        Utility.Deserialize(stream, sProfilErw)
        Utility.Deserialize(stream, sProfilVariante)
        Utility.Deserialize(stream, sEigenKey)
        Utility.Deserialize(stream, iOperator)
        Utility.Deserialize(stream, sEigenWert)
      Finally
        ' Runs even when a read throws, so the stream is closed before the exception leaves the
        ' method.
        stream.Flush()
        stream.Close()
      End Try

    End Sub
#End Region

#Region " Implementation of ISimpleCloneable "
    Public Function Clone() As UMflgzusatzprofil Implements ISimpleCloneable(Of UMflgzusatzprofil).Clone
      ' Each initializer assignment goes through the property setter, so the Nothing checks also
      ' apply to the copy. Byte values are copied directly, and each object field receives the
      ' result of its own Clone() call rather than the original reference.
      Return New UMflgzusatzprofil With _
      {.ebene = ebene _
      , .rang = rang _
      , .profart = profart _
      , .profnr = profnr.Clone() _
      , .formel = formel.Clone() _
      , .sKz = sKz _
      , .iEinheitenNr = iEinheitenNr.Clone() _
      , .yWinkel = yWinkel _
      , .yLage = yLage _
      , .eBreite = eBreite.Clone() _
      , .sFormelErw = sFormelErw.Clone() _
      , .iLieferArt = iLieferArt.Clone() _
      , .sProfilErw = sProfilErw.Clone() _
      , .sProfilVariante = sProfilVariante.Clone() _
      , .sEigenKey = sEigenKey.Clone() _
      , .iOperator = iOperator.Clone() _
      , .sEigenWert = sEigenWert.Clone() _
      }
    End Function
#End Region

#Region " Implementation of ITransformable "
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' Adds up the serialized size of every field in layout order. Serialize uses this total as
      ' the stream size, so the two methods must list the same fields. The 0 at each end adds
      ' nothing and only keeps every field line in the same form.
      SizeOf = 0 _
             + Utility.SizeOf(ebene) _
             + Utility.SizeOf(rang) _
             + Utility.SizeOf(profart) _
             + Utility.SizeOf(profnr) _
             + Utility.SizeOf(formel) _
             + Utility.SizeOf(sKz) _
             + Utility.SizeOf(iEinheitenNr) _
             + Utility.SizeOf(yWinkel) _
             + Utility.SizeOf(yLage) _
             + Utility.SizeOf(eBreite) _
             + Utility.SizeOf(sFormelErw) _
             + Utility.SizeOf(iLieferArt) _
             + Utility.SizeOf(sProfilErw) _
             + Utility.SizeOf(sProfilVariante) _
             + Utility.SizeOf(sEigenKey) _
             + Utility.SizeOf(iOperator) _
             + Utility.SizeOf(sEigenWert) _
             + 0
    End Function
#End Region
#Region " Implementation of ITransformable "
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The stream is created with the size from SizeOf, so every field written below must also be
      ' counted there.
      Dim stream As New ArchiveStream(SizeOf())
      Try
        stream.WriteBytes(Utility.Serialize(ebene))
        stream.WriteBytes(Utility.Serialize(rang))
        stream.WriteBytes(Utility.Serialize(profart))
        stream.WriteBytes(Utility.Serialize(profnr))
        stream.WriteBytes(Utility.Serialize(formel))
        stream.WriteBytes(Utility.Serialize(sKz))
        stream.WriteBytes(Utility.Serialize(iEinheitenNr))
        stream.WriteBytes(Utility.Serialize(yWinkel))
        stream.WriteBytes(Utility.Serialize(yLage))
        stream.WriteBytes(Utility.Serialize(eBreite))
        stream.WriteBytes(Utility.Serialize(sFormelErw))
        stream.WriteBytes(Utility.Serialize(iLieferArt))
        stream.WriteBytes(Utility.Serialize(sProfilErw))
        stream.WriteBytes(Utility.Serialize(sProfilVariante))
        stream.WriteBytes(Utility.Serialize(sEigenKey))
        stream.WriteBytes(Utility.Serialize(iOperator))
        stream.WriteBytes(Utility.Serialize(sEigenWert))
        ' ToArray is taken inside Try, so the result exists before Finally closes the stream.
        Serialize = stream.ToArray
      Finally
        ' Runs on success and on failure, so the stream is released even when a field fails to
        ' serialize.
        stream.Flush()
        stream.Close()
      End Try
    End Function
#End Region

  End Class
#End Region
End Namespace
