Option Explicit On
Option Infer Off
Option Strict On

Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Infill input record. The field order in Deserialize, SizeOf and Serialize defines the byte
''' layout, and sText is the last field.
''' </summary>
Public NotInheritable Class UMfuellungsEingabe
    Implements ISimpleCloneable(Of UMfuellungsEingabe), ITransformable

    ''' <summary> Standard (Eingabe vorschlagen) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sStandard As New Byte6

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
    ''' Has no doc comment but is part of the layout, between sKosten and sModell. Removing it
    ''' shifts every later field.
    ''' </summary>
    Private m_sModus As Byte

    ''' <summary> Position/Modell  </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sModell As New Byte6

    ''' <summary> Ansicht/Grundriß </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sSkizze As New Byte5

    ''' <summary> Vergleichsort </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sVerglOrt As Byte

    ''' <summary> Textpositionen [0 bis 2] </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sText(2) As Byte30

    Private Const s_Version As Integer = 1

    ''' <summary> Create new instance of <see cref='UMfuellungsEingabe'/> </summary>
    Public Sub New()
        MyBase.New
        ' The declaration m_sText(2) gives three slots that start as Nothing. They are prepared
        ' here before any other member uses them.
        Utility.Initialize(sText)
    End Sub

    ''' <summary> Create new instance of <see cref='UMfuellungsEingabe'/> </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMfuellungsEingabe'/> from</param>
    Public Sub New(ByVal transformation() As Byte)
        MyBase.New
        ' Reads into the existing sub-objects and into the sText array this record holds.
        Utility.Initialize(sText)
        Deserialize(transformation)
    End Sub

    ''' <summary> Standard (Eingabe vorschlagen) </summary>
    Public Property sStandard() As Byte6
        Get
            Return m_sStandard
        End Get
        Set(ByVal value As Byte6)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_sStandard = value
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
            ' Returns the internal array itself, so replacing an element through it changes this
            ' record.
            Return m_sText
        End Get
        Set(ByVal value As Byte30())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' The array length is fixed at three. A different length is rejected instead of
            ' resizing the array.
            If Not Me.m_sText.Length = value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            ' Copies element references into the existing array, so the array object never changes
            ' but its Byte30 entries are shared with the caller's array.
            Array.Copy(value, Me.m_sText, value.Length)
        End Set
    End Property

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary> Initialize current instance of <see cref='UMfuellungsEingabe'/> with values from <see cref='Byte'/>() </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMfuellungsEingabe'/> from</param>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim zStream As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(zStream, CType(sStandard, ITransformable))
            Utility.Deserialize(zStream, sFehlerKz)
            Utility.Deserialize(zStream, sChByte)
            Utility.Deserialize(zStream, CType(sKosten, ITransformable))
            Utility.Deserialize(zStream, sModus)
            Utility.Deserialize(zStream, CType(sModell, ITransformable))
            Utility.Deserialize(zStream, CType(sSkizze, ITransformable))
            Utility.Deserialize(zStream, sVerglOrt)
            ' Casting to ITransformable() yields the same array, so the entries already held by
            ' this record are the ones filled.
            Utility.Deserialize(zStream, CType(sText, ITransformable()))
        Finally
            zStream.Flush()
            zStream.Close()
        End Try
    End Sub

    ''' <summary> Clone current instance of <see cref="UMfuellungsEingabe"/></summary>
    Public Overloads Function Clone() As UMfuellungsEingabe Implements ISimpleCloneable(Of UMfuellungsEingabe).Clone
        Dim new_instance As New UMfuellungsEingabe
        new_instance.sStandard = sStandard.Clone()
        new_instance.sFehlerKz = sFehlerKz
        new_instance.sChByte = sChByte
        new_instance.sKosten = sKosten.Clone()
        new_instance.sModus = sModus
        new_instance.sModell = sModell.Clone()
        new_instance.sSkizze = sSkizze.Clone()
        new_instance.sVerglOrt = sVerglOrt
        ' Fills the new instance's own sText array instead of assigning this one, so the two
        ' records keep separate arrays.
        Utility.Clone(Of Byte30)(sText, new_instance.sText)
        Return new_instance
    End Function

    ''' <summary> Evaluate resulting size of current instance of <see cref='UMfuellungsEingabe'/> </summary>
    ''' <returns><see cref='Integer'/> </returns>
    ''' <remarks>implements on top-level</remarks>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Sums the same fields as Serialize, including all three sText entries.
        Dim iLength As Integer = 0

        ' top level initialization
        iLength += Utility.SizeOf(CType(sStandard, ITransformable))
        iLength += Utility.SizeOf(sFehlerKz)
        iLength += Utility.SizeOf(sChByte)
        iLength += Utility.SizeOf(CType(sKosten, ITransformable))
        iLength += Utility.SizeOf(sModus)
        iLength += Utility.SizeOf(CType(sModell, ITransformable))
        iLength += Utility.SizeOf(CType(sSkizze, ITransformable))
        iLength += Utility.SizeOf(sVerglOrt)
        iLength += Utility.SizeOf(CType(sText, ITransformable()))

        ' return resulting size
        Return iLength
    End Function

    ''' <summary> Transform current instance of <see cref='UMfuellungsEingabe'/> to <see cref='Byte'/>() </summary>
    ''' <returns><see cref='Byte'/>() from current <see cref='UMfuellungsEingabe'/></returns>
    ''' <remarks>transformation code to binary format</remarks>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf())
        Dim buffer() As Byte = Nothing
        Try
            ' top level reflection
            stream.WriteBytes(Utility.Serialize(CType(sStandard, ITransformable)))
            stream.WriteBytes(Utility.Serialize(sFehlerKz))
            stream.WriteBytes(Utility.Serialize(sChByte))
            stream.WriteBytes(Utility.Serialize(CType(sKosten, ITransformable)))
            stream.WriteBytes(Utility.Serialize(sModus))
            stream.WriteBytes(Utility.Serialize(CType(sModell, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(sSkizze, ITransformable)))
            stream.WriteBytes(Utility.Serialize(sVerglOrt))
            stream.WriteBytes(Utility.Serialize(CType(sText, ITransformable())))

            ' Taken before the stream is closed in Finally.
            buffer = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return buffer
    End Function

End Class
End Namespace
