Option Explicit On
Option Infer Off
Option Strict On

Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Record of one added profile, stored as a fixed sequence of fields with no tags or length
''' prefixes. Deserialize, SizeOf, Serialize and Clone each name the fields in the same order.
''' Adding, removing or reordering a field means changing all four together, or stored blocks are
''' read into the wrong fields.
''' </summary>
Public NotInheritable Class UMflgzusatzprofilX
    Implements ISimpleCloneable(Of UMflgzusatzprofilX), ITransformable

    ''' <summary> Block-Ebene (1-10) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_ebene As Byte

    ''' <summary> Rang (1-10) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_rang As Byte

    ''' <summary> Profilart (0-8) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_profart As Byte

    ''' <summary> Profilnummer </summary>
    ''' <remarks> top-level property</remarks>
    Private m_profnr As New Byte11X

    ''' <summary> Formel/Zahlenwert </summary>
    ''' <remarks> top-level property</remarks>
    Private m_formel As New Byte30X

    ''' <summary> Sonderkennzeichen (0-255) (0=Normal) / isVariabel, istZufall, istNormale Quelle </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sKz As Byte

    ''' <summary> Einheitsnummer (Indizes: 0 Länge, 1 Gewicht, 2 Fläche * siehe <!--CRef:EinheitenNr()--!>, 3 Ausmaß * siehe <!--CRef:AusmaßeNr()--!>, 4 Menge * siehe <!--CRef:MengeNr()--!>, 5 Sonderzeichen * siehe <!--CRef:EinheitenZeichen()--!>) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_iEinheitenNr As New Byte2

    ''' <summary> Breitenwinkel </summary>
    ''' <remarks> top-level property</remarks>
    Private m_yWinkel As Byte

    ''' <summary> Breitenlage </summary>
    ''' <remarks> top-level property</remarks>
    Private m_yLage As Byte

    ''' <summary> Breite bzw. Einsatz </summary>
    ''' <remarks> top-level property</remarks>
    Private m_eBreite As New Byte4

    ''' <summary> Formel bei Elementen </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sFormelErw As New Byte70X

    ''' <summary>
    ''' Version is reported through ITransformable but Serialize never writes it into the byte
    ''' block, so a block carries no marker of the layout that produced it.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary> Create new instance of <see cref='UMflgzusatzprofilX'/> </summary>
    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary> Create new instance of <see cref='UMflgzusatzprofilX'/> </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMflgzusatzprofilX'/> from</param>
    Public Sub New(ByVal transformation() As Byte)
        MyBase.New
        ' Reads into the sub-objects the field initializers have already created, so those
        ' initializers must stay in place.
        Deserialize(transformation)
    End Sub

    ''' <summary> Block-Ebene (1-10) </summary>
    Public Property ebene() As Byte
        Get
            Return m_ebene
        End Get
        Set(ByVal value As Byte)
            ' The documented range 1-10 is not checked; any Byte is stored and later serialized as
            ' is.
            m_ebene = value
        End Set
    End Property

    ''' <summary> Rang (1-10) </summary>
    Public Property rang() As Byte
        Get
            Return m_rang
        End Get
        Set(ByVal value As Byte)
            m_rang = value
        End Set
    End Property

    ''' <summary> Profilart (0-8) </summary>
    Public Property profart() As Byte
        Get
            Return m_profart
        End Get
        Set(ByVal value As Byte)
            ' The documented range 0-8 is not checked here either.
            m_profart = value
        End Set
    End Property

    ''' <summary> Profilnummer </summary>
    Public Property profnr() As Byte11X
        Get
            ' Returns the live instance, so changes made through the returned object alter this
            ' record. Use Clone for an independent copy.
            Return m_profnr
        End Get
        Set(ByVal value As Byte11X)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' Stores the caller's instance without copying, so the caller and this record share it
            ' afterwards.
            m_profnr = value
        End Set
    End Property

    ''' <summary> Formel/Zahlenwert </summary>
    Public Property formel() As Byte30X
        Get
            Return m_formel
        End Get
        Set(ByVal value As Byte30X)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_formel = value
        End Set
    End Property

    ''' <summary> Sonderkennzeichen (0-255) (0=Normal) / isVariabel, istZufall, istNormale Quelle </summary>
    Public Property sKz() As Byte
        Get
            Return m_sKz
        End Get
        Set(ByVal value As Byte)
            m_sKz = value
        End Set
    End Property

    ''' <summary> Einheitsnummer (Indizes: 0 Länge, 1 Gewicht, 2 Fläche * siehe <!--CRef:EinheitenNr()--!>, 3 Ausmaß * siehe <!--CRef:AusmaßeNr()--!>, 4 Menge * siehe <!--CRef:MengeNr()--!>, 5 Sonderzeichen * siehe <!--CRef:EinheitenZeichen()--!>) </summary>
    Public Property iEinheitenNr() As Byte2
        Get
            Return m_iEinheitenNr
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_iEinheitenNr = value
        End Set
    End Property

    ''' <summary> Breitenwinkel </summary>
    Public Property yWinkel() As Byte
        Get
            Return m_yWinkel
        End Get
        Set(ByVal value As Byte)
            m_yWinkel = value
        End Set
    End Property

    ''' <summary> Breitenlage </summary>
    Public Property yLage() As Byte
        Get
            Return m_yLage
        End Get
        Set(ByVal value As Byte)
            m_yLage = value
        End Set
    End Property

    ''' <summary> Breite bzw. Einsatz </summary>
    Public Property eBreite() As Byte4
        Get
            Return m_eBreite
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_eBreite = value
        End Set
    End Property

    ''' <summary> Formel bei Elementen </summary>
    Public Property sFormelErw() As Byte70X
        Get
            Return m_sFormelErw
        End Get
        Set(ByVal value As Byte70X)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_sFormelErw = value
        End Set
    End Property

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary> Initialize current instance of <see cref='UMflgzusatzprofilX'/> with values from <see cref='Byte'/>() </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMflgzusatzprofilX'/> from</param>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim zStream As New ArchiveStream(transformation)
        Try
            ' Fields are read in exactly the order Serialize writes them. A Byte field and a
            ' sub-object field are not interchangeable positions.
            Utility.Deserialize(zStream, ebene)
            Utility.Deserialize(zStream, rang)
            Utility.Deserialize(zStream, profart)
            ' A CType result cannot be assigned back to the property, so the existing sub-object
            ' is filled in place rather than replaced.
            Utility.Deserialize(zStream, CType(profnr, ITransformable))
            Utility.Deserialize(zStream, CType(formel, ITransformable))
            Utility.Deserialize(zStream, sKz)
            Utility.Deserialize(zStream, CType(iEinheitenNr, ITransformable))
            Utility.Deserialize(zStream, yWinkel)
            Utility.Deserialize(zStream, yLage)
            Utility.Deserialize(zStream, CType(eBreite, ITransformable))
            Utility.Deserialize(zStream, CType(sFormelErw, ITransformable))
        Finally
            ' Runs even when a read throws, so the stream is closed on every path.
            zStream.Flush()
            zStream.Close()
        End Try
    End Sub

    ''' <summary> Clone current instance of <see cref="UMflgzusatzprofilX"/></summary>
    Public Shadows Function Clone() As UMflgzusatzprofilX Implements ISimpleCloneable(Of UMflgzusatzprofilX).Clone
        ' Sub-objects are cloned one by one and Byte fields copied by value, so the copy shares no
        ' instance with this record. A new field has to be added here as well.
        Return New UMflgzusatzprofilX() With {.ebene = ebene, .rang = rang, .profart = profart, .profnr = profnr.Clone(), .formel = formel.Clone(), .sKz = sKz, .iEinheitenNr = iEinheitenNr.Clone(), .yWinkel = yWinkel, .yLage = yLage, .eBreite = eBreite.Clone(), .sFormelErw = sFormelErw.Clone()}
    End Function

    ''' <summary> Evaluate resulting size of current instance of <see cref='UMflgzusatzprofilX'/> </summary>
    ''' <returns><see cref='Integer'/> </returns>
    ''' <remarks>implements on more level below the top-level</remarks>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Must add up exactly the fields Serialize writes, because Serialize creates its stream
        ' with this size.
        Dim iLength As Integer = 0

        ' base initialization
        iLength += Utility.SizeOf(ebene)
        iLength += Utility.SizeOf(rang)
        iLength += Utility.SizeOf(profart)
        iLength += Utility.SizeOf(CType(profnr, ITransformable))
        iLength += Utility.SizeOf(CType(formel, ITransformable))
        iLength += Utility.SizeOf(sKz)
        iLength += Utility.SizeOf(CType(iEinheitenNr, ITransformable))
        iLength += Utility.SizeOf(yWinkel)
        iLength += Utility.SizeOf(yLage)
        iLength += Utility.SizeOf(CType(eBreite, ITransformable))
        iLength += Utility.SizeOf(CType(sFormelErw, ITransformable))
        ' return resulting size
        Return iLength
    End Function

    ''' <summary> Transform current instance of <see cref='UMflgzusatzprofilX'/> to <see cref='Byte'/>() </summary>
    ''' <returns><see cref='Byte'/>() from current <see cref='UMflgzusatzprofilX'/></returns>
    ''' <remarks>transformation code to binary format</remarks>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created with the size from SizeOf, which is why both methods must list the
        ' same fields.
        Dim stream As New ArchiveStream(SizeOf())
        Dim buffer() As Byte = Nothing
        Try
            ' basic reflection
            stream.WriteBytes(Utility.Serialize(ebene))
            stream.WriteBytes(Utility.Serialize(rang))
            stream.WriteBytes(Utility.Serialize(profart))
            stream.WriteBytes(Utility.Serialize(CType(profnr, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(formel, ITransformable)))
            stream.WriteBytes(Utility.Serialize(sKz))
            stream.WriteBytes(Utility.Serialize(CType(iEinheitenNr, ITransformable)))
            stream.WriteBytes(Utility.Serialize(yWinkel))
            stream.WriteBytes(Utility.Serialize(yLage))
            stream.WriteBytes(Utility.Serialize(CType(eBreite, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(sFormelErw, ITransformable)))
            ' The array is taken before the Finally block closes the stream.
            buffer = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return buffer
    End Function

End Class
End Namespace
