' Defines six record classes, each pairing plain properties with a byte-array round trip through
' Framework.IO.ArchiveStream and the Utility helpers. Serialize creates a stream sized by SizeOf,
' writes each member's Utility.Serialize bytes in a fixed order and returns the stream's array.
' The byte-array constructor passes such an array to Deserialize, which reads the members back in
' that same order. Deserialize reads purely by position, so in each class SizeOf, Serialize and
' Deserialize must list the same members in the same sequence, and a member added to one must also
' be added to the other two and to Clone. Each class reports a Version of 1, which Serialize does
' not write into the bytes.
Namespace Types

  ''' <summary>
  ''' Holds three Int16 values and one Single, serialized in declaration order; with no arrays or
  ''' nested objects, Clone can copy everything by plain assignment.
  ''' </summary>
  Public NotInheritable Class TROLLbediengruppe
    Implements ISimpleCloneable(Of TROLLbediengruppe), ITransformable

#Region " Konstruktor "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds the object directly from bytes made by Serialize; the array must hold the members in
    ''' the order Deserialize reads them, because nothing in this class checks the layout or the
    ''' Version.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
      Me.Deserialize(transformation)
    End Sub

#End Region

#Region " Eigenschaften "

    Private m_iPtrBedienSystem As Int16
    Public Property iPtrBedienSystem() As Int16
      Get
        Return Me.m_iPtrBedienSystem
      End Get
      Set(ByVal value As Int16)
        Me.m_iPtrBedienSystem = value
      End Set
    End Property

    Private m_iPtrBedienung As Int16
    Public Property iPtrBedienung() As Int16
      Get
        Return Me.m_iPtrBedienung
      End Get
      Set(ByVal value As Int16)
        Me.m_iPtrBedienung = value
      End Set
    End Property

    Private m_iBedienSeite As Int16
    Public Property iBedienSeite() As Int16
      Get
        Return Me.m_iBedienSeite
      End Get
      Set(ByVal value As Int16)
        Me.m_iBedienSeite = value
      End Set
    End Property

    ''' <summary>
    ''' The only floating-point member here, read and written last, after the three Int16 values.
    ''' </summary>
    Private m_eGurthoehe As Single
    Public Property eGurthoehe() As Single
      Get
        Return Me.m_eGurthoehe
      End Get
      Set(ByVal value As Single)
        Me.m_eGurthoehe = value
      End Set
    End Property

#End Region

#Region " Implementierung @ ITransformable "

    ''' <summary>
    ''' Returns the class constant below; since Serialize never writes this number, it cannot be
    ''' recovered from the serialized bytes.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return TROLLbediengruppe.s_Version
      End Get
    End Property

    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Reads by position, with each Utility.Deserialize call taking the next value from the stream
    ''' for the named property. The sequence must therefore match Serialize and SizeOf exactly;
    ''' reordering or inserting a line on one side only makes every later read start at the wrong
    ''' place.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      Dim stream As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(stream, Me.iPtrBedienSystem)
        Utility.Deserialize(stream, Me.iPtrBedienung)
        Utility.Deserialize(stream, Me.iBedienSeite)
        Utility.Deserialize(stream, Me.eGurthoehe)
      Finally
        ' Runs whether or not a read throws, so the stream is also closed on malformed input; with
        ' no Catch, the exception still reaches the caller.
        stream.Flush()
        stream.Close()
      End Try
    End Sub

#End Region

#Region " Implementierung @ ISimpleCloneable "

    ''' <summary>
    ''' Every member is a value type, so the object initializer copies all state and the clone
    ''' shares nothing with this instance.
    ''' </summary>
    Public Function Clone() As TROLLbediengruppe Implements ISimpleCloneable(Of TROLLbediengruppe).Clone
      Return New TROLLbediengruppe With {
        .iPtrBedienSystem = Me.iPtrBedienSystem,
        .iPtrBedienung = Me.iPtrBedienung,
        .iBedienSeite = Me.iBedienSeite,
        .eGurthoehe = Me.eGurthoehe
      }
    End Function

#End Region

#Region " Implementierung @ ITransformable "

    ''' <summary>
    ''' Adds up Utility.SizeOf for each member in the order Serialize writes them: here three Int16
    ''' sizes plus one Single size. Serialize uses this total to create its stream.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim iSizeOf As Integer
      iSizeOf = 0
      iSizeOf += Utility.SizeOf(Me.iPtrBedienSystem)
      iSizeOf += Utility.SizeOf(Me.iPtrBedienung)
      iSizeOf += Utility.SizeOf(Me.iBedienSeite)
      iSizeOf += Utility.SizeOf(Me.eGurthoehe)
      Return iSizeOf
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' Creates the write stream with the byte count from SizeOf, so a member written here but not
      ' counted there makes that count disagree with the bytes actually written.
      Dim stream As New Framework.IO.ArchiveStream(Me.SizeOf())
      Dim abValue() As Byte = Nothing
      Try
        stream.WriteBytes(Utility.Serialize(Me.iPtrBedienSystem))
        stream.WriteBytes(Utility.Serialize(Me.iPtrBedienung))
        stream.WriteBytes(Utility.Serialize(Me.iBedienSeite))
        stream.WriteBytes(Utility.Serialize(Me.eGurthoehe))

        ' Takes the array while the stream is still open; Finally closes it afterwards.
        abValue = stream.ToArray()
      Finally
        stream.Flush()
        stream.Close()
      End Try
      ' abValue is set only after all four writes succeed; if any write throws, the exception
      ' leaves the method before this Return.
      Return abValue
    End Function

#End Region

  End Class

  ''' <summary>
  ''' The largest record in the file: 25 members, including two nested echtkoord values and five
  ''' fixed-length Single arrays, all written and read in declaration order.
  ''' </summary>
  Public NotInheritable Class TROLLbereich
    Implements ISimpleCloneable(Of TROLLbereich), ITransformable

#Region " Konstruktor "

    ''' <summary>
    ''' Passes each of the five arrays to Utility.Initialize with 0.0F; the arrays already exist
    ''' from their field declarations, and the getters hand over the instance's own arrays.
    ''' </summary>
    Public Sub New()
      Utility.Initialize(Me.ePx, 0.0F)
      Utility.Initialize(Me.eRahmenBreite, 0.0F)
      Utility.Initialize(Me.eNippelAufRahmen, 0.0F)
      Utility.Initialize(Me.eMasse, 0.0F)
      Utility.Initialize(Me.eMassEinstand, 0.0F)
    End Sub

    ''' <summary>
    ''' Skips the Initialize calls of the parameterless constructor; field initializers still create
    ''' tBld, tAufd and the five arrays before Deserialize runs, so each member it reads into
    ''' already exists.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
      Me.Deserialize(transformation)
    End Sub

#End Region

#Region " Eigenschaften "

    Private m_sKz As Char
    Public Property sKz() As Char
      Get
        Return Me.m_sKz
      End Get
      Set(ByVal value As Char)
        Me.m_sKz = value
      End Set
    End Property

    Private m_iUrNr As Int16
    Public Property iUrNr() As Int16
      Get
        Return Me.m_iUrNr
      End Get
      Set(ByVal value As Int16)
        Me.m_iUrNr = value
      End Set
    End Property

    Private m_iIdO As Int16
    Public Property iIdO() As Int16
      Get
        Return Me.m_iIdO
      End Get
      Set(ByVal value As Int16)
        Me.m_iIdO = value
      End Set
    End Property

    Private m_iIdU As Int16
    Public Property iIdU() As Int16
      Get
        Return Me.m_iIdU
      End Get
      Set(ByVal value As Int16)
        Me.m_iIdU = value
      End Set
    End Property

    Private m_iIdL As Int16
    Public Property iIdL() As Int16
      Get
        Return Me.m_iIdL
      End Get
      Set(ByVal value As Int16)
        Me.m_iIdL = value
      End Set
    End Property

    Private m_iIdR As Int16
    Public Property iIdR() As Int16
      Get
        Return Me.m_iIdR
      End Get
      Set(ByVal value As Int16)
        Me.m_iIdR = value
      End Set
    End Property

    ''' <summary>
    ''' Created with the object and guarded against Nothing by the setter, so tBld is never Nothing;
    ''' Clone, SizeOf and Serialize use it without checking.
    ''' </summary>
    Private m_tBld As New echtkoord()
    Public Property tBld() As echtkoord
      Get
        Return Me.m_tBld
      End Get
      Set(ByVal value As echtkoord)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_tBld = value
      End Set
    End Property

    ''' <summary>
    ''' Has the same Nothing guard as tBld; the two echtkoord members are read and written one after
    ''' the other, tBld first.
    ''' </summary>
    Private m_tAufd As New echtkoord()
    Public Property tAufd() As echtkoord
      Get
        Return Me.m_tAufd
      End Get
      Set(ByVal value As echtkoord)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_tAufd = value
      End Set
    End Property

    ''' <summary>
    ''' Three elements (indices 0 to 2). The getter returns the instance's own array, so writing one
    ''' element changes this object directly, while assigning a whole array goes through the
    ''' length-checked copy below.
    ''' </summary>
    Private m_ePx(0 To 2) As Single
    Public Property ePx() As Single()
      Get
        Return Me.m_ePx
      End Get
      Set(ByVal value As Single())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' Rejects any array whose length differs from the fixed size, for example a 2- or
        ' 4-element array for this 3-element field, so the field keeps its length.
        If Me.m_ePx.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        ' Copies the values into the existing array instead of keeping the caller's reference, so
        ' later changes to the caller's array do not reach this object.
        Array.Copy(value, Me.m_ePx, value.Length)
      End Set
    End Property

    Private m_eUnterkanteFuehr As Single
    Public Property eUnterkanteFuehr() As Single
      Get
        Return Me.m_eUnterkanteFuehr
      End Get
      Set(ByVal value As Single)
        Me.m_eUnterkanteFuehr = value
      End Set
    End Property

    Private m_eRahmenBreite(0 To 2) As Single
    Public Property eRahmenBreite() As Single()
      Get
        Return Me.m_eRahmenBreite
      End Get
      Set(ByVal value As Single())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If Me.m_eRahmenBreite.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_eRahmenBreite, value.Length)
      End Set
    End Property

    Private m_eLichtmass As Single
    Public Property eLichtmass() As Single
      Get
        Return Me.m_eLichtmass
      End Get
      Set(ByVal value As Single)
        Me.m_eLichtmass = value
      End Set
    End Property

    Private m_eFuehrLichtmass As Single
    Public Property eFuehrLichtmass() As Single
      Get
        Return Me.m_eFuehrLichtmass
      End Get
      Set(ByVal value As Single)
        Me.m_eFuehrLichtmass = value
      End Set
    End Property

    Private m_eNippelAufMass As Single
    Public Property eNippelAufMass() As Single
      Get
        Return Me.m_eNippelAufMass
      End Get
      Set(ByVal value As Single)
        Me.m_eNippelAufMass = value
      End Set
    End Property

    Private m_ePanzerBreite As Single
    Public Property ePanzerBreite() As Single
      Get
        Return Me.m_ePanzerBreite
      End Get
      Set(ByVal value As Single)
        Me.m_ePanzerBreite = value
      End Set
    End Property

    Private m_ePanzerHoehe As Single
    Public Property ePanzerHoehe() As Single
      Get
        Return Me.m_ePanzerHoehe
      End Get
      Set(ByVal value As Single)
        Me.m_ePanzerHoehe = value
      End Set
    End Property

    Private m_eNippelAufRahmen(0 To 2) As Single
    Public Property eNippelAufRahmen() As Single()
      Get
        Return Me.m_eNippelAufRahmen
      End Get
      Set(ByVal value As Single())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If Me.m_eNippelAufRahmen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_eNippelAufRahmen, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Eleven elements (indices 0 to 10), the only array in the class longer than three; assigning
    ''' it requires an 11-element array.
    ''' </summary>
    Private m_eMasse(0 To 10) As Single
    Public Property eMasse() As Single()
      Get
        Return Me.m_eMasse
      End Get
      Set(ByVal value As Single())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If Me.m_eMasse.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_eMasse, value.Length)
      End Set
    End Property

    Private m_eMassVerm As Single
    Public Property eMassVerm() As Single
      Get
        Return Me.m_eMassVerm
      End Get
      Set(ByVal value As Single)
        Me.m_eMassVerm = value
      End Set
    End Property

    Private m_eMassEinstand(0 To 2) As Single
    Public Property eMassEinstand() As Single()
      Get
        Return Me.m_eMassEinstand
      End Get
      Set(ByVal value As Single())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If Me.m_eMassEinstand.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_eMassEinstand, value.Length)
      End Set
    End Property

    Private m_iBedienBereich As Int16
    Public Property iBedienBereich() As Int16
      Get
        Return Me.m_iBedienBereich
      End Get
      Set(ByVal value As Int16)
        Me.m_iBedienBereich = value
      End Set
    End Property

    Private m_iLfdNrBedien As Int16
    Public Property iLfdNrBedien() As Int16
      Get
        Return Me.m_iLfdNrBedien
      End Get
      Set(ByVal value As Int16)
        Me.m_iLfdNrBedien = value
      End Set
    End Property

    Private m_iBedienGruppe As Int16
    Public Property iBedienGruppe() As Int16
      Get
        Return Me.m_iBedienGruppe
      End Get
      Set(ByVal value As Int16)
        Me.m_iBedienGruppe = value
      End Set
    End Property

    Private m_iPtrPanzer As Int16
    Public Property iPtrPanzer() As Int16
      Get
        Return Me.m_iPtrPanzer
      End Get
      Set(ByVal value As Int16)
        Me.m_iPtrPanzer = value
      End Set
    End Property

    Private m_iLieferArtPanzer As Int16
    Public Property iLieferArtPanzer() As Int16
      Get
        Return Me.m_iLieferArtPanzer
      End Get
      Set(ByVal value As Int16)
        Me.m_iLieferArtPanzer = value
      End Set
    End Property

#End Region

#Region " Implementierung @ ITransformable "

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return TROLLbereich.s_Version
      End Get
    End Property

    ''' <summary>
    ''' Deserialize neither reads nor compares a version number, so it assumes bytes in exactly the
    ''' current 25-member order.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Reads all 25 members in declaration order, matching SizeOf and Serialize. Scalars, the two
    ''' echtkoord values and the five arrays are interleaved, so a change anywhere in the list
    ''' affects every member read after it.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      Dim stream As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(stream, Me.sKz)
        Utility.Deserialize(stream, Me.iUrNr)
        Utility.Deserialize(stream, Me.iIdO)
        Utility.Deserialize(stream, Me.iIdU)
        Utility.Deserialize(stream, Me.iIdL)
        Utility.Deserialize(stream, Me.iIdR)
        ' echtkoord values are passed to Utility.Deserialize just like the scalars; the tBld and
        ' tAufd setters throw ArgumentNullException if Nothing is assigned to them.
        Utility.Deserialize(stream, Me.tBld)
        Utility.Deserialize(stream, Me.tAufd)
        ' Arrays go through their properties, so any array assigned back must have the field's
        ' fixed length or the setter throws ArgumentOutOfRangeException.
        Utility.Deserialize(stream, Me.ePx)
        Utility.Deserialize(stream, Me.eUnterkanteFuehr)
        Utility.Deserialize(stream, Me.eRahmenBreite)
        Utility.Deserialize(stream, Me.eLichtmass)
        Utility.Deserialize(stream, Me.eFuehrLichtmass)
        Utility.Deserialize(stream, Me.eNippelAufMass)
        Utility.Deserialize(stream, Me.ePanzerBreite)
        Utility.Deserialize(stream, Me.ePanzerHoehe)
        Utility.Deserialize(stream, Me.eNippelAufRahmen)
        Utility.Deserialize(stream, Me.eMasse)
        Utility.Deserialize(stream, Me.eMassVerm)
        Utility.Deserialize(stream, Me.eMassEinstand)
        Utility.Deserialize(stream, Me.iBedienBereich)
        Utility.Deserialize(stream, Me.iLfdNrBedien)
        Utility.Deserialize(stream, Me.iBedienGruppe)
        Utility.Deserialize(stream, Me.iPtrPanzer)
        Utility.Deserialize(stream, Me.iLieferArtPanzer)
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Sub

#End Region

#Region " Implementierung @ ISimpleCloneable "

    ''' <summary>
    ''' Starts from the parameterless constructor, so the clone gets freshly allocated and
    ''' initialized arrays before the values are copied over, and shares no array with this
    ''' instance.
    ''' </summary>
    Public Function Clone() As TROLLbereich Implements ISimpleCloneable(Of TROLLbereich).Clone
      Dim value As TROLLbereich
      value = New TROLLbereich()
      value.sKz = Me.sKz
      value.iUrNr = Me.iUrNr
      value.iIdO = Me.iIdO
      value.iIdU = Me.iIdU
      value.iIdL = Me.iIdL
      value.iIdR = Me.iIdR

      ' Assigns the results of echtkoord.Clone instead of this object's own references; the setter
      ' throws if the result is Nothing.
      value.tBld = Me.tBld.Clone()
      value.tAufd = Me.tAufd.Clone()
      ' Copies into the target's existing array; both arrays have the same fixed length, so
      ' Me.ePx.Length is also the target length.
      Array.Copy(Me.ePx, value.ePx, Me.ePx.Length)
      value.eUnterkanteFuehr = Me.eUnterkanteFuehr
      Array.Copy(Me.eRahmenBreite, value.eRahmenBreite, Me.eRahmenBreite.Length)
      value.eLichtmass = Me.eLichtmass
      value.eFuehrLichtmass = Me.eFuehrLichtmass
      value.eNippelAufMass = Me.eNippelAufMass
      value.ePanzerBreite = Me.ePanzerBreite
      value.ePanzerHoehe = Me.ePanzerHoehe
      Array.Copy(Me.eNippelAufRahmen, value.eNippelAufRahmen, Me.eNippelAufRahmen.Length)
      Array.Copy(Me.eMasse, value.eMasse, Me.eMasse.Length)
      value.eMassVerm = Me.eMassVerm
      Array.Copy(Me.eMassEinstand, value.eMassEinstand, Me.eMassEinstand.Length)

      value.iBedienBereich = Me.iBedienBereich
      value.iLfdNrBedien = Me.iLfdNrBedien
      value.iBedienGruppe = Me.iBedienGruppe
      value.iPtrPanzer = Me.iPtrPanzer
      value.iLieferArtPanzer = Me.iLieferArtPanzer
      Return value
    End Function

#End Region

#Region " Implementierung @ ITransformable "

    ''' <summary>
    ''' Sums the per-member sizes in write order: 10 Int16 values, one Char, two echtkoord values, 7
    ''' scalar Singles and five Single arrays holding 3 + 3 + 3 + 11 + 3 = 23 elements, which is 30
    ''' Single values in all. The byte total depends on what Utility.SizeOf reports for each type,
    ''' and it sizes the stream in Serialize.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim iSizeOf As Integer
      iSizeOf = 0
      iSizeOf += Utility.SizeOf(Me.sKz)
      iSizeOf += Utility.SizeOf(Me.iUrNr)
      iSizeOf += Utility.SizeOf(Me.iIdO)
      iSizeOf += Utility.SizeOf(Me.iIdU)
      iSizeOf += Utility.SizeOf(Me.iIdL)
      iSizeOf += Utility.SizeOf(Me.iIdR)
      iSizeOf += Utility.SizeOf(Me.tBld)
      iSizeOf += Utility.SizeOf(Me.tAufd)
      iSizeOf += Utility.SizeOf(Me.ePx)
      iSizeOf += Utility.SizeOf(Me.eUnterkanteFuehr)
      iSizeOf += Utility.SizeOf(Me.eRahmenBreite)
      iSizeOf += Utility.SizeOf(Me.eLichtmass)
      iSizeOf += Utility.SizeOf(Me.eFuehrLichtmass)
      iSizeOf += Utility.SizeOf(Me.eNippelAufMass)
      iSizeOf += Utility.SizeOf(Me.ePanzerBreite)
      iSizeOf += Utility.SizeOf(Me.ePanzerHoehe)
      iSizeOf += Utility.SizeOf(Me.eNippelAufRahmen)
      iSizeOf += Utility.SizeOf(Me.eMasse)
      iSizeOf += Utility.SizeOf(Me.eMassVerm)
      iSizeOf += Utility.SizeOf(Me.eMassEinstand)
      iSizeOf += Utility.SizeOf(Me.iBedienBereich)
      iSizeOf += Utility.SizeOf(Me.iLfdNrBedien)
      iSizeOf += Utility.SizeOf(Me.iBedienGruppe)
      iSizeOf += Utility.SizeOf(Me.iPtrPanzer)
      iSizeOf += Utility.SizeOf(Me.iLieferArtPanzer)
      Return iSizeOf
    End Function

    ''' <summary>
    ''' Writes the members in the same 25-step order that Deserialize reads; each Utility.Serialize
    ''' call yields a byte array that WriteBytes adds to the stream.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim stream As New Framework.IO.ArchiveStream(Me.SizeOf())
      Dim abValue() As Byte = Nothing
      Try
        stream.WriteBytes(Utility.Serialize(Me.sKz))
        stream.WriteBytes(Utility.Serialize(Me.iUrNr))
        stream.WriteBytes(Utility.Serialize(Me.iIdO))
        stream.WriteBytes(Utility.Serialize(Me.iIdU))
        stream.WriteBytes(Utility.Serialize(Me.iIdL))
        stream.WriteBytes(Utility.Serialize(Me.iIdR))
        stream.WriteBytes(Utility.Serialize(Me.tBld))
        stream.WriteBytes(Utility.Serialize(Me.tAufd))
        stream.WriteBytes(Utility.Serialize(Me.ePx))
        stream.WriteBytes(Utility.Serialize(Me.eUnterkanteFuehr))
        stream.WriteBytes(Utility.Serialize(Me.eRahmenBreite))
        stream.WriteBytes(Utility.Serialize(Me.eLichtmass))
        stream.WriteBytes(Utility.Serialize(Me.eFuehrLichtmass))
        stream.WriteBytes(Utility.Serialize(Me.eNippelAufMass))
        stream.WriteBytes(Utility.Serialize(Me.ePanzerBreite))
        stream.WriteBytes(Utility.Serialize(Me.ePanzerHoehe))
        stream.WriteBytes(Utility.Serialize(Me.eNippelAufRahmen))
        stream.WriteBytes(Utility.Serialize(Me.eMasse))
        stream.WriteBytes(Utility.Serialize(Me.eMassVerm))
        stream.WriteBytes(Utility.Serialize(Me.eMassEinstand))
        stream.WriteBytes(Utility.Serialize(Me.iBedienBereich))
        stream.WriteBytes(Utility.Serialize(Me.iLfdNrBedien))
        stream.WriteBytes(Utility.Serialize(Me.iBedienGruppe))
        stream.WriteBytes(Utility.Serialize(Me.iPtrPanzer))
        stream.WriteBytes(Utility.Serialize(Me.iLieferArtPanzer))

        ' Converts the written bytes into the result before Finally closes the stream; a failed
        ' write leaves through the exception instead, so no partial array is returned.
        abValue = stream.ToArray()
      Finally
        stream.Flush()
        stream.Close()
      End Try
      Return abValue
    End Function

#End Region

  End Class

  ''' <summary>
  ''' The smallest record here: two Int16 values, iIdLR then iPfNr, with no arrays or nested
  ''' objects.
  ''' </summary>
  Public NotInheritable Class TROLLid
    Implements ISimpleCloneable(Of TROLLid), ITransformable

#Region " Konstruktor "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The fields start at 0 and are then overwritten by the two reads in Deserialize.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
      Me.Deserialize(transformation)
    End Sub

#End Region

#Region " Eigenschaften "

    Private m_iIdLR As Int16
    Public Property iIdLR() As Int16
      Get
        Return Me.m_iIdLR
      End Get
      Set(ByVal value As Int16)
        Me.m_iIdLR = value
      End Set
    End Property

    Private m_iPfNr As Int16
    Public Property iPfNr() As Int16
      Get
        Return Me.m_iPfNr
      End Get
      Set(ByVal value As Int16)
        Me.m_iPfNr = value
      End Set
    End Property

#End Region

#Region " Implementierung @ ITransformable "

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return TROLLid.s_Version
      End Get
    End Property

    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Reads iIdLR first, then iPfNr; swapping these two lines without also swapping Serialize
    ''' would exchange the two values on every round trip.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      Dim stream As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(stream, Me.iIdLR)
        Utility.Deserialize(stream, Me.iPfNr)
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Sub

#End Region

#Region " Implementierung @ ISimpleCloneable "

    ''' <summary>
    ''' Both members are value types, so the new instance is a fully independent copy.
    ''' </summary>
    Public Function Clone() As TROLLid Implements ISimpleCloneable(Of TROLLid).Clone
      Return New TROLLid With {
        .iIdLR = Me.iIdLR,
        .iPfNr = Me.iPfNr
      }
    End Function

#End Region

#Region " Implementierung @ ITransformable "

    ''' <summary>
    ''' Two terms, one per Int16, in write order, giving twice what Utility.SizeOf reports for an
    ''' Int16.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim iSizeOf As Integer
      iSizeOf = 0
      iSizeOf += Utility.SizeOf(Me.iIdLR)
      iSizeOf += Utility.SizeOf(Me.iPfNr)
      Return iSizeOf
    End Function

    ''' <summary>
    ''' Produces the bytes the byte-array constructor accepts: iIdLR first, then iPfNr, in a stream
    ''' sized by SizeOf.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim stream As New Framework.IO.ArchiveStream(Me.SizeOf())
      Dim abValue() As Byte = Nothing
      Try
        stream.WriteBytes(Utility.Serialize(Me.iIdLR))
        stream.WriteBytes(Utility.Serialize(Me.iPfNr))

        abValue = stream.ToArray()
      Finally
        stream.Flush()
        stream.Close()
      End Try
      Return abValue
    End Function

#End Region

  End Class

  ''' <summary>
  ''' Holds a Char followed by two Int16 values; sKz comes first in its byte layout, as it does in
  ''' TROLLbereich, TROLLprofile and TROLLsonstiges.
  ''' </summary>
  Public NotInheritable Class TROLLpfosten
    Implements ISimpleCloneable(Of TROLLpfosten), ITransformable

#Region " Konstruktor "

    Public Sub New()
    End Sub

    Public Sub New(ByVal transformation() As Byte)
      Me.Deserialize(transformation)
    End Sub

#End Region

#Region " Eigenschaften "

    Private m_sKz As Char
    Public Property sKz() As Char
      Get
        Return Me.m_sKz
      End Get
      Set(ByVal value As Char)
        Me.m_sKz = value
      End Set
    End Property

    Private m_iUrNr As Int16
    Public Property iUrNr() As Int16
      Get
        Return Me.m_iUrNr
      End Get
      Set(ByVal value As Int16)
        Me.m_iUrNr = value
      End Set
    End Property

    Private m_iPfNr As Int16
    Public Property iPfNr() As Int16
      Get
        Return Me.m_iPfNr
      End Get
      Set(ByVal value As Int16)
        Me.m_iPfNr = value
      End Set
    End Property

#End Region

#Region " Implementierung @ ITransformable "

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return TROLLpfosten.s_Version
      End Get
    End Property

    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Reads the Char first and then the two Int16 values, the same sequence Serialize and SizeOf
    ''' use; Finally closes the stream even when a read throws.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      Dim stream As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(stream, Me.sKz)
        Utility.Deserialize(stream, Me.iUrNr)
        Utility.Deserialize(stream, Me.iPfNr)
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Sub

#End Region

#Region " Implementierung @ ISimpleCloneable "

    Public Function Clone() As TROLLpfosten Implements ISimpleCloneable(Of TROLLpfosten).Clone
      Return New TROLLpfosten With {
        .sKz = Me.sKz,
        .iUrNr = Me.iUrNr,
        .iPfNr = Me.iPfNr
      }
    End Function

#End Region

#Region " Implementierung @ ITransformable "

    ''' <summary>
    ''' For this class the total is Utility.SizeOf of one Char plus that of two Int16 values.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim iSizeOf As Integer
      iSizeOf = 0
      iSizeOf += Utility.SizeOf(Me.sKz)
      iSizeOf += Utility.SizeOf(Me.iUrNr)
      iSizeOf += Utility.SizeOf(Me.iPfNr)
      Return iSizeOf
    End Function

    ''' <summary>
    ''' Writes sKz, iUrNr and iPfNr in the read order of Deserialize, into a stream sized by SizeOf.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim stream As New Framework.IO.ArchiveStream(Me.SizeOf())
      Dim abValue() As Byte = Nothing
      Try
        stream.WriteBytes(Utility.Serialize(Me.sKz))
        stream.WriteBytes(Utility.Serialize(Me.iUrNr))
        stream.WriteBytes(Utility.Serialize(Me.iPfNr))

        abValue = stream.ToArray()
      Finally
        stream.Flush()
        stream.Close()
      End Try
      Return abValue
    End Function

#End Region

  End Class

  ''' <summary>
  ''' Holds a Char, two Int16 values and a 3-element Single array; besides TROLLbereich it is the
  ''' only class here with an array member, so its Clone copies elements instead of assigning.
  ''' </summary>
  Public NotInheritable Class TROLLprofile
    Implements ISimpleCloneable(Of TROLLprofile), ITransformable

#Region " Konstruktor "

    Public Sub New()
      ' Passes ePx to Utility.Initialize with 0.0F, as TROLLbereich does for its arrays; the
      ' byte-array constructor skips this step and goes straight to Deserialize.
      Utility.Initialize(Me.ePx, 0.0F)
    End Sub

    Public Sub New(ByVal transformation() As Byte)
      Me.Deserialize(transformation)
    End Sub

#End Region

#Region " Eigenschaften "

    Private m_sKz As Char
    Public Property sKz() As Char
      Get
        Return Me.m_sKz
      End Get
      Set(ByVal value As Char)
        Me.m_sKz = value
      End Set
    End Property

    Private m_iIdx As Int16
    Public Property iIdx() As Int16
      Get
        Return Me.m_iIdx
      End Get
      Set(ByVal value As Int16)
        Me.m_iIdx = value
      End Set
    End Property

    Private m_iId As Int16
    Public Property iId() As Int16
      Get
        Return Me.m_iId
      End Get
      Set(ByVal value As Int16)
        Me.m_iId = value
      End Set
    End Property

    ''' <summary>
    ''' Fixed at three elements. The getter exposes the live array, and the setter accepts only a
    ''' 3-element array, whose values it copies in.
    ''' </summary>
    Private m_ePx(0 To 2) As Single
    Public Property ePx() As Single()
      Get
        Return Me.m_ePx
      End Get
      Set(ByVal value As Single())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If Me.m_ePx.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_ePx, value.Length)
      End Set
    End Property

#End Region

#Region " Implementierung @ ITransformable "

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return TROLLprofile.s_Version
      End Get
    End Property

    Private Const s_Version As Integer = 1

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      Dim stream As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(stream, Me.sKz)
        Utility.Deserialize(stream, Me.iIdx)
        Utility.Deserialize(stream, Me.iId)
        ' ePx is read last, so its bytes follow those of sKz, iIdx and iId in the stream.
        Utility.Deserialize(stream, Me.ePx)
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Sub

#End Region

#Region " Implementierung @ ISimpleCloneable "

    ''' <summary>
    ''' Builds the copy through the parameterless constructor so it has its own ePx array;
    ''' Array.Copy then fills it, and later changes to this ePx do not reach the clone.
    ''' </summary>
    Public Function Clone() As TROLLprofile Implements ISimpleCloneable(Of TROLLprofile).Clone
      Dim value As TROLLprofile
      value = New TROLLprofile()
      value.sKz = Me.sKz
      value.iIdx = Me.iIdx
      value.iId = Me.iId
      Array.Copy(Me.ePx, value.ePx, Me.ePx.Length)
      Return value
    End Function

#End Region

#Region " Implementierung @ ITransformable "

    ''' <summary>
    ''' Sums one Char, two Int16 values and whatever Utility.SizeOf reports for the 3-element ePx
    ''' array, in write order.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim iSizeOf As Integer
      iSizeOf = 0
      iSizeOf += Utility.SizeOf(Me.sKz)
      iSizeOf += Utility.SizeOf(Me.iIdx)
      iSizeOf += Utility.SizeOf(Me.iId)
      iSizeOf += Utility.SizeOf(Me.ePx)
      Return iSizeOf
    End Function

    ''' <summary>
    ''' Writes sKz, iIdx, iId and then ePx, matching the read order in Deserialize.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim stream As New Framework.IO.ArchiveStream(Me.SizeOf())
      Dim abValue() As Byte = Nothing
      Try
        stream.WriteBytes(Utility.Serialize(Me.sKz))
        stream.WriteBytes(Utility.Serialize(Me.iIdx))
        stream.WriteBytes(Utility.Serialize(Me.iId))
        stream.WriteBytes(Utility.Serialize(Me.ePx))

        abValue = stream.ToArray()
      Finally
        stream.Flush()
        stream.Close()
      End Try
      Return abValue
    End Function

#End Region

  End Class

  ''' <summary>
  ''' Holds a Char followed by three Int16 values; like the other classes here, it is serialized by
  ''' position in declaration order.
  ''' </summary>
  Public NotInheritable Class TROLLsonstiges
    Implements ISimpleCloneable(Of TROLLsonstiges), ITransformable

#Region " Konstruktor "

    Public Sub New()
    End Sub

    Public Sub New(ByVal transformation() As Byte)
      Me.Deserialize(transformation)
    End Sub

#End Region

#Region " Eigenschaften "

    Private m_sKz As Char
    Public Property sKz() As Char
      Get
        Return Me.m_sKz
      End Get
      Set(ByVal value As Char)
        Me.m_sKz = value
      End Set
    End Property

    Private m_iId As Int16
    Public Property iId() As Int16
      Get
        Return Me.m_iId
      End Get
      Set(ByVal value As Int16)
        Me.m_iId = value
      End Set
    End Property

    Private m_iPtr As Int16
    Public Property iPtr() As Int16
      Get
        Return Me.m_iPtr
      End Get
      Set(ByVal value As Int16)
        Me.m_iPtr = value
      End Set
    End Property

    Private m_iLieferArt As Int16
    Public Property iLieferArt() As Int16
      Get
        Return Me.m_iLieferArt
      End Get
      Set(ByVal value As Int16)
        Me.m_iLieferArt = value
      End Set
    End Property

#End Region

#Region " Implementierung @ ITransformable "

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return TROLLsonstiges.s_Version
      End Get
    End Property

    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Reads the four members in declaration order. The last three are all Int16, so reordering
    ''' them among themselves would not make a read fail but would move values between properties.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      Dim stream As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(stream, Me.sKz)
        Utility.Deserialize(stream, Me.iId)
        Utility.Deserialize(stream, Me.iPtr)
        Utility.Deserialize(stream, Me.iLieferArt)
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Sub

#End Region

#Region " Implementierung @ ISimpleCloneable "

    ''' <summary>
    ''' All four members are value types, so the initializer copy shares no state with this
    ''' instance.
    ''' </summary>
    Public Function Clone() As TROLLsonstiges Implements ISimpleCloneable(Of TROLLsonstiges).Clone
      Return New TROLLsonstiges With {
        .sKz = Me.sKz,
        .iId = Me.iId,
        .iPtr = Me.iPtr,
        .iLieferArt = Me.iLieferArt
      }
    End Function

#End Region

#Region " Implementierung @ ITransformable "

    ''' <summary>
    ''' One Char size plus three Int16 sizes, summed in write order.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim iSizeOf As Integer
      iSizeOf = 0
      iSizeOf += Utility.SizeOf(Me.sKz)
      iSizeOf += Utility.SizeOf(Me.iId)
      iSizeOf += Utility.SizeOf(Me.iPtr)
      iSizeOf += Utility.SizeOf(Me.iLieferArt)
      Return iSizeOf
    End Function

    ''' <summary>
    ''' Creates the stream from SizeOf, adds the four members' byte arrays in declaration order and
    ''' returns the stream contents.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim stream As New Framework.IO.ArchiveStream(Me.SizeOf())
      Dim abValue() As Byte = Nothing
      Try
        stream.WriteBytes(Utility.Serialize(Me.sKz))
        stream.WriteBytes(Utility.Serialize(Me.iId))
        stream.WriteBytes(Utility.Serialize(Me.iPtr))
        stream.WriteBytes(Utility.Serialize(Me.iLieferArt))

        abValue = stream.ToArray()
      Finally
        stream.Flush()
        stream.Close()
      End Try
      ' Returns the array taken before the stream was closed; a failed write ends the method with
      ' its exception instead.
      Return abValue
    End Function

#End Region

  End Class

End Namespace
