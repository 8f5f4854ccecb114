Option Explicit On
Option Infer Off
Option Strict On

Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Glass product entry. It has no sStandard. It starts with sKbez, sLieferant and the per-level
''' iFehlerKz and iChByte, and adds sSkizze2 after sSkizze. Its byte block is therefore not
''' interchangeable with that of UMfuellungsEingabe, even though the middle fields match.
''' </summary>
Public NotInheritable Class UMfuellungsEingabeGlasProdukt
    Implements ISimpleCloneable(Of UMfuellungsEingabeGlasProdukt), ITransformable

    ''' <summary> Beschreibung  (Kurzbezeichnung; als Key benötigt)  </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sKbez As New Byte20

    ''' <summary> Lieferant  </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sLieferant As New Byte20

    ''' <summary> Fehlerkennzeichen (pro Ebene 0-255) (0=O.K.) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_iFehlerKz As New Byte4

    ''' <summary> Changebyte (pro Ebene 0-255) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_iChByte As New Byte4

    ''' <summary> Fehlerkennzeichen (0-255) (0=O.K.) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sFehlerKz As Byte

    ''' <summary> Changebyte (0-255) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sChByte As Byte

    ''' <summary> Kosten </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sKosten As New Byte6

    ''' <summary>
    ''' Undocumented, but serialized between sKosten and sModell.
    ''' </summary>
    Private m_sModus As Byte

    ''' <summary> Position/Modell  </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sModell As New Byte6

    ''' <summary> Ansicht/Grundriß </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sSkizze As New Byte5

    ''' <summary> Ansicht2/Grundriß2 </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sSkizze2 As New Byte5

    ''' <summary> Vergleichsort </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sVerglOrt As Byte

    ''' <summary> Textpositionen [0 bis 2] </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sText(2) As Byte30

    Private Const s_Version As Integer = 1

    ''' <summary> Create new instance of <see cref='UMfuellungsEingabeGlasProdukt'/> </summary>
    Public Sub New()
        MyBase.New
        ' The declaration m_sText(2) leaves three slots as Nothing until this call prepares them.
        Utility.Initialize(sText)
    End Sub

    ''' <summary> Create new instance of <see cref='UMfuellungsEingabeGlasProdukt'/> </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMfuellungsEingabeGlasProdukt'/> from</param>
    Public Sub New(ByVal transformation() As Byte)
        MyBase.New
        ' Reads into the sub-objects created by the field initializers and into the existing sText
        ' array, whose three slots are prepared first.
        Utility.Initialize(sText)
        Deserialize(transformation)
    End Sub

    ''' <summary> Beschreibung  (Kurzbezeichnung; als Key benötigt)  </summary>
    Public Property sKbez() As Byte20
        Get
            ' Returns the live instance. Because sKbez is described as a key, editing it through
            ' this getter changes the key of this record in place.
            Return m_sKbez
        End Get
        Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' Stores the caller's instance without copying. Two records given the same instance
            ' share one key object.
            m_sKbez = value
        End Set
    End Property

    ''' <summary> Lieferant  </summary>
    Public Property sLieferant() As Byte20
        Get
            Return m_sLieferant
        End Get
        Set(ByVal value As Byte20)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_sLieferant = value
        End Set
    End Property

    ''' <summary> Fehlerkennzeichen (pro Ebene 0-255) (0=O.K.) </summary>
    Public Property iFehlerKz() As Byte4
        Get
            Return m_iFehlerKz
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' Per-level flags live in this Byte4. The single-level flag is the separate Byte field
            ' sFehlerKz.
            m_iFehlerKz = value
        End Set
    End Property

    ''' <summary> Changebyte (pro Ebene 0-255) </summary>
    Public Property iChByte() As Byte4
        Get
            Return m_iChByte
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_iChByte = value
        End Set
    End Property

    ''' <summary> Fehlerkennzeichen (0-255) (0=O.K.) </summary>
    Public Property sFehlerKz() As Byte
        Get
            Return m_sFehlerKz
        End Get
        Set(ByVal value As Byte)
            m_sFehlerKz = value
        End Set
    End Property

    ''' <summary> Changebyte (0-255) </summary>
    Public Property sChByte() As Byte
        Get
            Return m_sChByte
        End Get
        Set(ByVal value As Byte)
            m_sChByte = value
        End Set
    End Property

    ''' <summary> Kosten </summary>
    Public Property sKosten() As Byte6
        Get
            Return m_sKosten
        End Get
        Set(ByVal value As Byte6)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_sKosten = value
        End Set
    End Property

    Public Property sModus() As Byte
        Get
            Return m_sModus
        End Get
        Set(ByVal value As Byte)
            m_sModus = value
        End Set
    End Property

    ''' <summary> Position/Modell  </summary>
    Public Property sModell() As Byte6
        Get
            Return m_sModell
        End Get
        Set(ByVal value As Byte6)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_sModell = value
        End Set
    End Property

    ''' <summary> Ansicht/Grundriß </summary>
    Public Property sSkizze() As Byte5
        Get
            Return m_sSkizze
        End Get
        Set(ByVal value As Byte5)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_sSkizze = value
        End Set
    End Property

    ''' <summary> Ansicht2/Grundriß2 </summary>
    Public Property sSkizze2() As Byte5
        Get
            Return m_sSkizze2
        End Get
        Set(ByVal value As Byte5)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_sSkizze2 = value
        End Set
    End Property

    ''' <summary> Vergleichsort </summary>
    Public Property sVerglOrt() As Byte
        Get
            Return m_sVerglOrt
        End Get
        Set(ByVal value As Byte)
            m_sVerglOrt = value
        End Set
    End Property

    ''' <summary> Textpositionen [0 bis 2] </summary>
    Public Property sText() As Byte30()
        Get
            ' Returns the internal array, so element changes through it reach this record.
            Return m_sText
        End Get
        Set(ByVal value As Byte30())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' The length must stay three. A mismatched array is rejected rather than resized.
            If Not Me.m_sText.Length = value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            ' Copies only element references, so the entries are shared with the caller's array
            ' while the array object itself stays the same.
            Array.Copy(value, Me.m_sText, value.Length)
        End Set
    End Property

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary> Initialize current instance of <see cref='UMfuellungsEingabeGlasProdukt'/> with values from <see cref='Byte'/>() </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMfuellungsEingabeGlasProdukt'/> from</param>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim zStream As New ArchiveStream(transformation)
        Try
            ' sKbez and sLieferant lead the block. Every later field depends on their sizes
            ' staying the same.
            Utility.Deserialize(zStream, CType(sKbez, ITransformable))
            Utility.Deserialize(zStream, CType(sLieferant, ITransformable))
            ' The per-level iFehlerKz and iChByte come before the single-byte sFehlerKz and
            ' sChByte. Swapping them shifts every later field.
            Utility.Deserialize(zStream, CType(iFehlerKz, ITransformable))
            Utility.Deserialize(zStream, CType(iChByte, ITransformable))
            Utility.Deserialize(zStream, sFehlerKz)
            Utility.Deserialize(zStream, sChByte)
            Utility.Deserialize(zStream, CType(sKosten, ITransformable))
            Utility.Deserialize(zStream, sModus)
            Utility.Deserialize(zStream, CType(sModell, ITransformable))
            Utility.Deserialize(zStream, CType(sSkizze, ITransformable))
            ' sSkizze2 directly follows sSkizze and precedes sVerglOrt, matching Serialize.
            Utility.Deserialize(zStream, CType(sSkizze2, ITransformable))
            Utility.Deserialize(zStream, sVerglOrt)
            ' The cast yields the same array, so its existing entries are filled.
            Utility.Deserialize(zStream, CType(sText, ITransformable()))
        Finally
            zStream.Flush()
            zStream.Close()
        End Try
    End Sub

    ''' <summary> Clone current instance of <see cref="UMfuellungsEingabeGlasProdukt"/></summary>
    Public Overloads Function Clone() As UMfuellungsEingabeGlasProdukt Implements ISimpleCloneable(Of UMfuellungsEingabeGlasProdukt).Clone
        Dim new_instance As New UMfuellungsEingabeGlasProdukt
        new_instance.sKbez = sKbez.Clone()
        new_instance.sLieferant = sLieferant.Clone()
        new_instance.iFehlerKz = iFehlerKz.Clone()
        new_instance.iChByte = iChByte.Clone()
        new_instance.sFehlerKz = sFehlerKz
        new_instance.sChByte = sChByte
        new_instance.sKosten = sKosten.Clone()
        new_instance.sModus = sModus
        new_instance.sModell = sModell.Clone()
        new_instance.sSkizze = sSkizze.Clone()
        new_instance.sSkizze2 = sSkizze2.Clone()
        new_instance.sVerglOrt = sVerglOrt
        ' Writes into the new instance's own sText array, which its constructor prepared, so the
        ' arrays are not shared.
        Utility.Clone(Of Byte30)(sText, new_instance.sText)
        Return new_instance
    End Function

    ''' <summary> Evaluate resulting size of current instance of <see cref='UMfuellungsEingabeGlasProdukt'/> </summary>
    ''' <returns><see cref='Integer'/> </returns>
    ''' <remarks>implements on top-level</remarks>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Must list the same fields as Serialize, because Serialize creates its stream with this
        ' size.
        Dim iLength As Integer = 0

        ' top level initialization
        iLength += Utility.SizeOf(CType(sKbez, ITransformable))
        iLength += Utility.SizeOf(CType(sLieferant, ITransformable))
        iLength += Utility.SizeOf(CType(iFehlerKz, ITransformable))
        iLength += Utility.SizeOf(CType(iChByte, ITransformable))
        iLength += Utility.SizeOf(sFehlerKz)
        iLength += Utility.SizeOf(sChByte)
        iLength += Utility.SizeOf(CType(sKosten, ITransformable))
        iLength += Utility.SizeOf(sModus)
        iLength += Utility.SizeOf(CType(sModell, ITransformable))
        iLength += Utility.SizeOf(CType(sSkizze, ITransformable))
        iLength += Utility.SizeOf(CType(sSkizze2, ITransformable))
        iLength += Utility.SizeOf(sVerglOrt)
        iLength += Utility.SizeOf(CType(sText, ITransformable()))

        ' return resulting size
        Return iLength
    End Function

    ''' <summary> Transform current instance of <see cref='UMfuellungsEingabeGlasProdukt'/> to <see cref='Byte'/>() </summary>
    ''' <returns><see cref='Byte'/>() from current <see cref='UMfuellungsEingabeGlasProdukt'/></returns>
    ''' <remarks>transformation code to binary format</remarks>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf())
        Dim buffer() As Byte = Nothing
        Try
            ' top level reflection
            stream.WriteBytes(Utility.Serialize(CType(sKbez, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(sLieferant, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(iFehlerKz, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(iChByte, ITransformable)))
            stream.WriteBytes(Utility.Serialize(sFehlerKz))
            stream.WriteBytes(Utility.Serialize(sChByte))
            stream.WriteBytes(Utility.Serialize(CType(sKosten, ITransformable)))
            stream.WriteBytes(Utility.Serialize(sModus))
            stream.WriteBytes(Utility.Serialize(CType(sModell, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(sSkizze, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(sSkizze2, ITransformable)))
            stream.WriteBytes(Utility.Serialize(sVerglOrt))
            stream.WriteBytes(Utility.Serialize(CType(sText, ITransformable())))

            ' Taken before the Finally block closes the stream.
            buffer = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return buffer
    End Function

End Class
End Namespace
