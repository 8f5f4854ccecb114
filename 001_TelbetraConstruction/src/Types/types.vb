' Four record types are defined here, each holding fields at fixed widths or fixed array lengths.
' MaicoExport, malaktion and MaschsysDAT implement ITransformable. In each of them, SizeOf sums
' the size of each field through Utility. Serialize writes the fields into an ArchiveStream
' created with that total, and Deserialize reads them back in the same order, so all three methods
' must list the same fields in the same sequence. MaicoFelddaten supports only cloning and has no
' byte form. Every setter keeps a field's width or array length unchanged, and each Clone builds
' its copy through those setters.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types

#Region "MaicoExport"

''' <summary>
''' Holds one export line as 21 FixedString fields whose declared widths add up to 358 characters.
''' The byte-array constructor fills the record through Deserialize. The parameterless constructor
''' leaves each field as created by FixedString with its declared width.
''' </summary>
Public NotInheritable Class MaicoExport
    Implements ISimpleCloneable(Of MaicoExport)
    Implements ITransformable
    ''' <summary>
    ''' These widths are set only here. Each setter rebuilds its field from the current field's
    ''' Length, so changing a number here changes what every later assignment produces.
    ''' </summary>
    Private m_sKunde As New FixedString(8)
    Private m_sTechBlatt As New FixedString(50)
    Private m_sKommission As New FixedString(50)
    Private m_sAuftrNr As New FixedString(6)
    Private m_sPosNr As New FixedString(4)
    Private m_sOeffnungsArt As New FixedString(12)
    Private m_sArtNrMaico As New FixedString(13)
    Private m_sArtNrKunde As New FixedString(13)
    Private m_sMenge As New FixedString(15)
    Private m_sTextArtikel As New FixedString(65)
    Private m_sEinzelPreis As New FixedString(13)
    Private m_sRabatt1 As New FixedString(4)
    Private m_sRabatt2 As New FixedString(4)
    Private m_sGesamtPreis As New FixedString(13)
    Private m_sPackEinh As New FixedString(10)
    Private m_sMontageZeit As New FixedString(13)
    Private m_sTeileArt As New FixedString(13)
    Private m_sGriffmass As New FixedString(10)
    Private m_sFluegelNr As New FixedString(20)
    Private m_sArbeitsplatz As New FixedString(20)
    Private m_sEnde As New FixedString(2)

    ''' <summary>
    ''' Exposed through ITransformable.Version. Serialize does not write it into the bytes, and
    ''' Deserialize does not check it.
    ''' </summary>
    Private Const s_Version As Integer = 1

#Region "Contructor(s)"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds a record from bytes in the layout Serialize writes. Any exception raised while
    ''' reading propagates out of the constructor after the stream has been closed.
    ''' </summary>
    Public Sub New( _
        ByVal transformation As Byte())
        MyBase.New()
        Deserialize(transformation)
    End Sub

#End Region

#Region "Properties"

    Public Property sKunde As FixedString
        Get
            Return (m_sKunde)
        End Get
        Set(value As FixedString)
            ' A null value is rejected before any state changes, so on failure the field keeps its
            ' previous content.
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Stores a new FixedString sized to the Length the field already has, not the caller's
            ' object. Its width therefore stays the one declared above (8 here) whatever width
            ' value carried, and the same rule holds for every FixedString setter below.
            m_sKunde = New FixedString(m_sKunde.Length, value)
        End Set
    End Property

    Public Property sTechBlatt As FixedString
        Get
            Return (m_sTechBlatt)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Same width-keeping rule, with the width taken from the 50-wide field.
            m_sTechBlatt = New FixedString(m_sTechBlatt.Length, value)
        End Set
    End Property

    Public Property sKommission As FixedString
        Get
            Return (m_sKommission)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sKommission = New FixedString(m_sKommission.Length, value)
        End Set
    End Property

    Public Property sAuftrNr As FixedString
        Get
            Return (m_sAuftrNr)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sAuftrNr = New FixedString(m_sAuftrNr.Length, value)
        End Set
    End Property

    Public Property sPosNr As FixedString
        Get
            Return (m_sPosNr)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sPosNr = New FixedString(m_sPosNr.Length, value)
        End Set
    End Property

    Public Property sOeffnungsArt As FixedString
        Get
            Return (m_sOeffnungsArt)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sOeffnungsArt = New FixedString(m_sOeffnungsArt.Length, value)
        End Set
    End Property

    Public Property sArtNrMaico As FixedString
        Get
            Return (m_sArtNrMaico)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Takes the width through the property, which returns this same field, so the result
            ' matches the pattern of the other setters.
            m_sArtNrMaico = New FixedString(sArtNrMaico.Length, value)
        End Set
    End Property

    Public Property sArtNrKunde As FixedString
        Get
            Return (m_sArtNrKunde)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sArtNrKunde = New FixedString(m_sArtNrKunde.Length, value)
        End Set
    End Property

    Public Property sMenge As FixedString
        Get
            Return (m_sMenge)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sMenge = New FixedString(m_sMenge.Length, value)
        End Set
    End Property

    Public Property sTextArtikel As FixedString
        Get
            Return (m_sTextArtikel)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' The widest field of the record, at 65. A value wider or narrower is still rebuilt at
            ' that width.
            m_sTextArtikel = New FixedString(m_sTextArtikel.Length, value)
        End Set
    End Property

    Public Property sEinzelPreis As FixedString
        Get
            Return (m_sEinzelPreis)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sEinzelPreis = New FixedString(m_sEinzelPreis.Length, value)
        End Set
    End Property

    Public Property sRabatt1 As FixedString
        Get
            Return (m_sRabatt1)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sRabatt1 = New FixedString(m_sRabatt1.Length, value)
        End Set
    End Property

    Public Property sRabatt2 As FixedString
        Get
            Return (m_sRabatt2)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sRabatt2 = New FixedString(m_sRabatt2.Length, value)
        End Set
    End Property

    Public Property sGesamtPreis As FixedString
        Get
            Return (m_sGesamtPreis)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sGesamtPreis = New FixedString(m_sGesamtPreis.Length, value)
        End Set
    End Property

    Public Property sPackEinh As FixedString
        Get
            Return (m_sPackEinh)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sPackEinh = New FixedString(m_sPackEinh.Length, value)
        End Set
    End Property

    Public Property sMontageZeit As FixedString
        Get
            Return (m_sMontageZeit)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sMontageZeit = New FixedString(m_sMontageZeit.Length, value)
        End Set
    End Property

    Public Property sTeileArt As FixedString
        Get
            Return (m_sTeileArt)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sTeileArt = New FixedString(m_sTeileArt.Length, value)
        End Set
    End Property

    Public Property sGriffmass As FixedString
        Get
            Return (m_sGriffmass)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sGriffmass = New FixedString(m_sGriffmass.Length, value)
        End Set
    End Property

    Public Property sFluegelNr As FixedString
        Get
            Return (m_sFluegelNr)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sFluegelNr = New FixedString(m_sFluegelNr.Length, value)
        End Set
    End Property


    Public Property sArbeitsplatz As FixedString
        Get
            Return (m_sArbeitsplatz)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sArbeitsplatz = New FixedString(m_sArbeitsplatz.Length, value)
        End Set
    End Property


    Public Property sEnde As FixedString
        Get
            Return (m_sEnde)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' The last and narrowest field, at width 2. It is also the last one written by
            ' Serialize and the last one read by Deserialize.
            m_sEnde = New FixedString(m_sEnde.Length, value)
        End Set
    End Property


    ''' <summary>
    ''' Returns the constant above. The member order in Serialize is what actually defines the
    ''' layout.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return (s_Version)
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Reads the 21 fields in exactly the order Serialize writes them. Each read starts where the
    ''' previous one stopped, so inserting, removing or reordering a field here without the same
    ''' change in Serialize and SizeOf shifts every later field.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)

        Try
            ' The first read starts at the beginning of the array given to the constructor.
            Utility.Deserialize(stream, sKunde)
            Utility.Deserialize(stream, sTechBlatt)
            Utility.Deserialize(stream, sKommission)
            Utility.Deserialize(stream, sAuftrNr)
            Utility.Deserialize(stream, sPosNr)
            Utility.Deserialize(stream, sOeffnungsArt)
            Utility.Deserialize(stream, sArtNrMaico)
            Utility.Deserialize(stream, sArtNrKunde)
            Utility.Deserialize(stream, sMenge)
            Utility.Deserialize(stream, sTextArtikel)
            Utility.Deserialize(stream, sEinzelPreis)
            Utility.Deserialize(stream, sRabatt1)
            Utility.Deserialize(stream, sRabatt2)
            Utility.Deserialize(stream, sGesamtPreis)
            Utility.Deserialize(stream, sPackEinh)
            Utility.Deserialize(stream, sMontageZeit)
            Utility.Deserialize(stream, sTeileArt)
            Utility.Deserialize(stream, sGriffmass)
            Utility.Deserialize(stream, sFluegelNr)
            Utility.Deserialize(stream, sArbeitsplatz)
            Utility.Deserialize(stream, sEnde)

        Finally
            ' Runs even when a read throws, so the stream is flushed and closed before the
            ' exception reaches the caller, including the byte-array constructor.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Each field is cloned and then passed through its setter, which wraps it again at this
    ''' record's width. The copy therefore holds new FixedString instances rather than the source's
    ''' own objects.
    ''' </summary>
    Public Function Clone() As MaicoExport Implements ISimpleCloneable(Of MaicoExport).Clone
        Return (New MaicoExport With { _
            .sKunde = sKunde.Clone, _
            .sTechBlatt = sTechBlatt.Clone, _
            .sKommission = sKommission.Clone, _
            .sAuftrNr = sAuftrNr.Clone, _
            .sPosNr = sPosNr.Clone, _
            .sOeffnungsArt = sOeffnungsArt.Clone, _
            .sArtNrMaico = sArtNrMaico.Clone, _
            .sArtNrKunde = sArtNrKunde.Clone, _
            .sMenge = sMenge.Clone, _
            .sTextArtikel = sTextArtikel.Clone, _
            .sEinzelPreis = sEinzelPreis.Clone, _
            .sRabatt1 = sRabatt1.Clone, _
            .sRabatt2 = sRabatt2.Clone, _
            .sGesamtPreis = sGesamtPreis.Clone, _
            .sPackEinh = sPackEinh.Clone, _
            .sMontageZeit = sMontageZeit.Clone, _
            .sTeileArt = sTeileArt.Clone, _
            .sGriffmass = sGriffmass.Clone, _
            .sFluegelNr = sFluegelNr.Clone, _
            .sArbeitsplatz = sArbeitsplatz.Clone, _
            .sEnde = sEnde.Clone _
            })
    End Function

    ''' <summary>
    ''' Sums Utility.SizeOf over the same 21 fields that Serialize writes. Serialize hands this
    ''' total to ArchiveStream, so a field added to one method must be added to the other. The
    ''' leading 0 lets every field line start with a plus sign.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return (0 _
             + Utility.SizeOf(sKunde) _
             + Utility.SizeOf(sTechBlatt) _
             + Utility.SizeOf(sKommission) _
             + Utility.SizeOf(sAuftrNr) _
             + Utility.SizeOf(sPosNr) _
             + Utility.SizeOf(sOeffnungsArt) _
             + Utility.SizeOf(sArtNrMaico) _
             + Utility.SizeOf(sArtNrKunde) _
             + Utility.SizeOf(sMenge) _
             + Utility.SizeOf(sTextArtikel) _
             + Utility.SizeOf(sEinzelPreis) _
             + Utility.SizeOf(sRabatt1) _
             + Utility.SizeOf(sRabatt2) _
             + Utility.SizeOf(sGesamtPreis) _
             + Utility.SizeOf(sPackEinh) _
             + Utility.SizeOf(sMontageZeit) _
             + Utility.SizeOf(sTeileArt) _
             + Utility.SizeOf(sGriffmass) _
             + Utility.SizeOf(sFluegelNr) _
             + Utility.SizeOf(sArbeitsplatz) _
             + Utility.SizeOf(sEnde) _
             )
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created from the SizeOf total before any field is written.
        Dim stream As New ArchiveStream(SizeOf)
        Dim data As Byte() = Nothing

        Try
            ' The write order here defines the byte layout that Deserialize expects.
            stream.WriteBytes(Utility.Serialize(sKunde))
            stream.WriteBytes(Utility.Serialize(sTechBlatt))
            stream.WriteBytes(Utility.Serialize(sKommission))
            stream.WriteBytes(Utility.Serialize(sAuftrNr))
            stream.WriteBytes(Utility.Serialize(sPosNr))
            stream.WriteBytes(Utility.Serialize(sOeffnungsArt))
            stream.WriteBytes(Utility.Serialize(sArtNrMaico))
            stream.WriteBytes(Utility.Serialize(sArtNrKunde))
            stream.WriteBytes(Utility.Serialize(sMenge))
            stream.WriteBytes(Utility.Serialize(sTextArtikel))
            stream.WriteBytes(Utility.Serialize(sEinzelPreis))
            stream.WriteBytes(Utility.Serialize(sRabatt1))
            stream.WriteBytes(Utility.Serialize(sRabatt2))
            stream.WriteBytes(Utility.Serialize(sGesamtPreis))
            stream.WriteBytes(Utility.Serialize(sPackEinh))
            stream.WriteBytes(Utility.Serialize(sMontageZeit))
            stream.WriteBytes(Utility.Serialize(sTeileArt))
            stream.WriteBytes(Utility.Serialize(sGriffmass))
            stream.WriteBytes(Utility.Serialize(sFluegelNr))
            stream.WriteBytes(Utility.Serialize(sArbeitsplatz))
            stream.WriteBytes(Utility.Serialize(sEnde))

            ' ToArray is taken inside Try, before Finally closes the stream.
            data = stream.ToArray

        Finally
            ' If any write throws, the stream is still flushed and closed and the exception
            ' propagates. Return is therefore never reached with data still Nothing.
            stream.Flush()
            stream.Close()
        End Try

        Return (data)
    End Function

#End Region

End Class

#End Region

#Region "MaicoFelddaten"

''' <summary>
''' Holds data for one field entry: FixedString fields of widths 6, 12 and 2, plain Single and Short
''' values, and two Strings of any length. It does not implement ITransformable, so it has no byte
''' form here, and its Version belongs to no interface.
''' </summary>
Public NotInheritable Class MaicoFelddaten
    Implements ISimpleCloneable(Of MaicoFelddaten)
    Private m_iFeldNr As Short
    Private m_sTyp As New FixedString(6)
    Private m_sArt As New FixedString(12)
    Private m_eBfBreite As Single
    Private m_eBfHoeheGriffGetr As Single
    Private m_eBfHoeheBand As Single
    Private m_eStich As Single
    Private m_eGewicht As Single
    Private m_eGriffHoehe As Single
    Private m_iOeffnend As Short
    Private m_sGriffLage As New FixedString(2)
    ''' <summary>
    ''' Both Strings start as String.Empty, and their setters reject Nothing, so neither ever holds
    ''' Nothing.
    ''' </summary>
    Private m_sFlgsystem As String = String.Empty
    Private m_sAusfAnstr As String = String.Empty

    Private Const s_Version As Integer = 1

#Region "Contructor(s)"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Properties"

    Public Property iFeldNr As Short
        Get
            Return (m_iFeldNr)
        End Get
        Set(value As Short)
            m_iFeldNr = value
        End Set
    End Property

    Public Property sTyp As FixedString
        Get
            Return (m_sTyp)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Keeps width 6 by rebuilding from the current field's Length, the same rule as in
            ' MaicoExport.
            m_sTyp = New FixedString(m_sTyp.Length, value)
        End Set
    End Property

    Public Property sArt As FixedString
        Get
            Return (m_sArt)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sArt = New FixedString(m_sArt.Length, value)
        End Set
    End Property

    Public Property eBfBreite As Single
        Get
            Return (m_eBfBreite)
        End Get
        Set(value As Single)
            ' The Single setters store the value as given, with no range check, so negative values
            ' and NaN pass through unchanged.
            m_eBfBreite = value
        End Set
    End Property

    Public Property eBfHoeheGriffGetr As Single
        Get
            Return (m_eBfHoeheGriffGetr)
        End Get
        Set(value As Single)
            m_eBfHoeheGriffGetr = value
        End Set
    End Property

    Public Property eBfHoeheBand As Single
        Get
            Return (m_eBfHoeheBand)
        End Get
        Set(value As Single)
            m_eBfHoeheBand = value
        End Set
    End Property

    Public Property eStich As Single
        Get
            Return (m_eStich)
        End Get
        Set(value As Single)
            m_eStich = value
        End Set
    End Property

    Public Property eGewicht As Single
        Get
            Return (m_eGewicht)
        End Get
        Set(value As Single)
            m_eGewicht = value
        End Set
    End Property

    Public Property eGriffHoehe As Single
        Get
            Return (m_eGriffHoehe)
        End Get
        Set(value As Single)
            m_eGriffHoehe = value
        End Set
    End Property

    Public Property iOeffnend As Short
        Get
            Return (m_iOeffnend)
        End Get
        Set(value As Short)
            m_iOeffnend = value
        End Set
    End Property

    Public Property sGriffLage As FixedString
        Get
            Return (m_sGriffLage)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Keeps the width at 2 whatever width the assigned value had.
            m_sGriffLage = New FixedString(m_sGriffLage.Length, value)
        End Set
    End Property

    Public Property sFlgsystem As String
        Get
            Return (m_sFlgsystem)
        End Get
        Set(value As String)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Unlike the FixedString setters, this keeps the caller's string as it is, with no
            ' length limit.
            m_sFlgsystem = value
        End Set
    End Property

    Public Property sAusfAnstr As String
        Get
            Return (m_sAusfAnstr)
        End Get
        Set(value As String)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_sAusfAnstr = value
        End Set
    End Property


    Public ReadOnly Property Version() As Integer
        Get
            Return (s_Version)
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Numeric fields are copied directly. FixedString fields go through Clone and the
    ''' width-keeping setters. The two Strings are shared by reference, which leaves the copy
    ''' independent because .NET strings are immutable.
    ''' </summary>
    Public Function Clone() As MaicoFelddaten Implements ISimpleCloneable(Of MaicoFelddaten).Clone
        Return (New MaicoFelddaten With {
            .iFeldNr = iFeldNr _
            , .sTyp = sTyp.Clone _
            , .sArt = sArt.Clone _
            , .eBfBreite = eBfBreite _
            , .eBfHoeheGriffGetr = eBfHoeheGriffGetr _
            , .eBfHoeheBand = eBfHoeheBand _
            , .eStich = eStich _
            , .eGewicht = eGewicht _
            , .eGriffHoehe = eGriffHoehe _
            , .iOeffnend = iOeffnend _
            , .sGriffLage = sGriffLage.Clone _
            , .sFlgsystem = sFlgsystem _
            , .sAusfAnstr = sAusfAnstr _
            })
    End Function

#End Region

End Class

#End Region

#Region "malaktion"

''' <summary>
''' Holds six Short values plus two fixed-length arrays: koord with 7 Single values (indices 0 to 6)
''' and raster with 5 Short values (indices 0 to 4).
''' </summary>
Public NotInheritable Class malaktion
    Implements ISimpleCloneable(Of malaktion)
    Implements ITransformable
    Private m_aktion As Short
    ''' <summary>
    ''' These array objects are never replaced, because the setters copy into them. Their lengths
    ''' therefore stay 7 and 5 for the life of the instance.
    ''' </summary>
    Private m_koord(0 To 6) As Single
    Private m_mpx As Short
    Private m_mpy As Short
    Private m_radius As Short
    ''' <summary>
    ''' Declared 0 To 4, so it holds five elements.
    ''' </summary>
    Private m_raster(0 To 4) As Short
    Private m_startwinkel As Short
    Private m_endwinkel As Short

    Private Const s_Version As Integer = 1

#Region "Contructor(s)"

    ''' <summary>
    ''' Zeroes both arrays through Utility.Initialize. Clone relies on this constructor to supply
    ''' arrays of the right lengths for Array.Copy.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Utility.Initialize(koord, 0.0F)
        Utility.Initialize(raster, CShort(0))
    End Sub

    ''' <summary>
    ''' Skips Utility.Initialize and runs Deserialize directly over the arrays allocated at
    ''' declaration.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        MyBase.New()
        Deserialize(transformation)
    End Sub

#End Region

#Region "Properties"

    Public Property aktion As Short
        Get
            Return m_aktion
        End Get
        Set(value As Short)
            m_aktion = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the internal array itself, so a caller can change its elements in place.
    ''' The setter copies value element by element into that same array.
    ''' </summary>
    Public Property koord As Single()
        Get
            Return m_koord
        End Get
        Set(value As Single())
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Lengths must match exactly. A 6- or 8-element array throws
            ' ArgumentOutOfRangeException because m_koord always has 7 elements, and nothing is
            ' copied.
            If (m_koord.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_koord, value.Length)
        End Set
    End Property

    Public Property mpx As Short
        Get
            Return m_mpx
        End Get
        Set(value As Short)
            m_mpx = value
        End Set
    End Property

    Public Property mpy As Short
        Get
            Return m_mpy
        End Get
        Set(value As Short)
            m_mpy = value
        End Set
    End Property

    Public Property radius As Short
        Get
            Return m_radius
        End Get
        Set(value As Short)
            m_radius = value
        End Set
    End Property

    Public Property raster As Short()
        Get
            Return m_raster
        End Get
        Set(value As Short())
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Same rule with 5 elements: for example, a 4-element array is rejected before any
            ' element is overwritten.
            If (m_raster.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_raster, value.Length)
        End Set
    End Property

    Public Property startwinkel As Short
        Get
            Return m_startwinkel
        End Get
        Set(value As Short)
            m_startwinkel = value
        End Set
    End Property

    Public Property endwinkel As Short
        Get
            Return m_endwinkel
        End Get
        Set(value As Short)
            m_endwinkel = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the constant 1. It is neither written by Serialize nor checked by Deserialize.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return (s_Version)
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Reads the eight members in the order Serialize writes them, and each read continues where
    ''' the previous one stopped. The arrays passed in are the existing 7- and 5-element instances.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)

        Try
            Utility.Deserialize(stream, aktion)
            Utility.Deserialize(stream, koord)
            Utility.Deserialize(stream, mpx)
            Utility.Deserialize(stream, mpy)
            Utility.Deserialize(stream, radius)
            Utility.Deserialize(stream, raster)
            Utility.Deserialize(stream, startwinkel)
            Utility.Deserialize(stream, endwinkel)

        Finally
            ' Runs whether or not a read failed, so the stream is closed before any exception
            ' leaves this method or the byte-array constructor.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the copy through the parameterless constructor, so its arrays already exist with
    ''' lengths 7 and 5. Elements are then copied with Array.Copy rather than by assigning
    ''' references, so source and copy never share an array.
    ''' </summary>
    Public Function Clone() As malaktion Implements ISimpleCloneable(Of malaktion).Clone
        Dim instance As New malaktion

        instance.aktion = aktion
        Array.Copy(koord, instance.koord, koord.Length)
        instance.mpx = mpx
        instance.mpy = mpy
        instance.radius = radius
        Array.Copy(raster, instance.raster, raster.Length)
        instance.startwinkel = startwinkel
        instance.endwinkel = endwinkel

        Return (instance)
    End Function

    ''' <summary>
    ''' Covers the same members, in the same order, as Serialize and Deserialize. Serialize uses the
    ''' total when it creates its stream.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return (0 _
             + Utility.SizeOf(aktion) _
             + Utility.SizeOf(koord) _
             + Utility.SizeOf(mpx) _
             + Utility.SizeOf(mpy) _
             + Utility.SizeOf(radius) _
             + Utility.SizeOf(raster) _
             + Utility.SizeOf(startwinkel) _
             + Utility.SizeOf(endwinkel) _
             )
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created from the SizeOf total before anything is written.
        Dim stream As New ArchiveStream(SizeOf)
        Dim data As Byte() = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(aktion))
            stream.WriteBytes(Utility.Serialize(koord))
            stream.WriteBytes(Utility.Serialize(mpx))
            stream.WriteBytes(Utility.Serialize(mpy))
            stream.WriteBytes(Utility.Serialize(radius))
            stream.WriteBytes(Utility.Serialize(raster))
            stream.WriteBytes(Utility.Serialize(startwinkel))
            stream.WriteBytes(Utility.Serialize(endwinkel))

            ' The array is taken before Finally closes the stream. An exception from any write
            ' skips the Return.
            data = stream.ToArray

        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return (data)
    End Function

#End Region

End Class

#End Region

#Region "MaschsysDat"

''' <summary>
''' Wraps a single FixedString of width 30 and follows the same SizeOf, Serialize and Deserialize
''' pattern as MaicoExport, with one member.
''' </summary>
Public NotInheritable Class MaschsysDAT
    Implements ISimpleCloneable(Of MaschsysDAT)
    Implements ITransformable
    Private m_sPuffer As New FixedString(30)

    Private Const s_Version As Integer = 1

#Region "Contructor(s)"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New( _
        ByVal transformation As Byte())
        MyBase.New()
        Deserialize(transformation)
    End Sub

#End Region

#Region "Properties"

    Public Property sPuffer As FixedString
        Get
            Return (m_sPuffer)
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            ' Keeps the width at 30 by rebuilding from the current field's Length. Nothing is
            ' rejected as too long or too short.
            m_sPuffer = New FixedString(m_sPuffer.Length, value)
        End Set
    End Property


    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return (s_Version)
        End Get
    End Property

#End Region

#Region "Methods"

    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)

        Try
            ' The only read, so the whole byte array given to the constructor describes this one
            ' field.
            Utility.Deserialize(stream, sPuffer)

        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    Public Function Clone() As MaschsysDAT Implements ISimpleCloneable(Of MaschsysDAT).Clone
        ' The cloned FixedString passes through the setter, so the copy holds its own width-30
        ' instance.
        Return (New MaschsysDAT With { _
            .sPuffer = sPuffer.Clone _
            })
    End Function

    ''' <summary>
    ''' Has only one member. Any member added later must appear here, in Serialize and in
    ''' Deserialize in the same order.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return (0 _
             + Utility.SizeOf(sPuffer) _
             )
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf)
        Dim data As Byte() = Nothing

        Try
            ' The only write, matching the single read in Deserialize.
            stream.WriteBytes(Utility.Serialize(sPuffer))

            data = stream.ToArray

        Finally
            ' Flush and Close run even if the write throws, and the exception then propagates
            ' without reaching Return.
            stream.Flush()
            stream.Close()
        End Try

        Return (data)
    End Function

#End Region

End Class

#End Region

End Namespace
