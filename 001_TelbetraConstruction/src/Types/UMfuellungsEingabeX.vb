Option Explicit On
Option Infer Off
Option Strict On

Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Has the same field order as UMfuellungsEingabe but uses the X variants of the field types. A
''' block from one class is read correctly by the other only if each pair of types serializes to the
''' same bytes.
''' </summary>
Public NotInheritable Class UMfuellungsEingabeX
    Implements ISimpleCloneable(Of UMfuellungsEingabeX), ITransformable

    ''' <summary> Standard (Eingabe vorschlagen) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sStandard As New Byte6X

    ''' <summary> Fehlerkennzeichen (0-255) (0=O.K.) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sFehlerKz As Byte

    ''' <summary> Changebyte (0-255) </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sChByte As Byte

    ''' <summary> Kosten </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sKosten As New Byte6X

    ''' <summary>
    ''' Undocumented, but part of the layout between sKosten and sModell.
    ''' </summary>
    Private m_sModus As Byte

    ''' <summary> Position/Modell  </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sModell As New Byte6X

    ''' <summary> Ansicht/Grundriß </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sSkizze As New Byte5X

    ''' <summary> Vergleichsort </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sVerglOrt As Byte

    ''' <summary> Textpositionen [0 bis 2] </summary>
    ''' <remarks> top-level property</remarks>
    Private m_sText(2) As Byte30X

    Private Const s_Version As Integer = 1

    ''' <summary> Create new instance of <see cref='UMfuellungsEingabeX'/> </summary>
    Public Sub New()
        MyBase.New
        ' The declaration m_sText(2) leaves three slots as Nothing until this call prepares them.
        Utility.Initialize(sText)
    End Sub

    ''' <summary> Create new instance of <see cref='UMfuellungsEingabeX'/> </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMfuellungsEingabeX'/> from</param>
    Public Sub New(ByVal transformation() As Byte)
        MyBase.New
        Utility.Initialize(sText)
        ' Reads into the sub-objects created by the field initializers and into the existing sText
        ' array.
        Deserialize(transformation)
    End Sub

    ''' <summary> Standard (Eingabe vorschlagen) </summary>
    Public Property sStandard() As Byte6X
        Get
            ' Returns the live instance. Changes through it alter this record.
            Return m_sStandard
        End Get
        Set(ByVal value As Byte6X)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' Keeps the caller's instance without copying, so both sides share it.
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
    Public Property sKosten() As Byte6X
        Get
            Return m_sKosten
        End Get
        Set(ByVal value As Byte6X)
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
    Public Property sModell() As Byte6X
        Get
            Return m_sModell
        End Get
        Set(ByVal value As Byte6X)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_sModell = value
        End Set
    End Property

    ''' <summary> Ansicht/Grundriß </summary>
    Public Property sSkizze() As Byte5X
        Get
            Return m_sSkizze
        End Get
        Set(ByVal value As Byte5X)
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
    Public Property sText() As Byte30X()
        Get
            ' Returns the internal array itself, not a copy.
            Return m_sText
        End Get
        Set(ByVal value As Byte30X())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' The length is fixed at three. Other lengths are rejected instead of resizing.
            If Not Me.m_sText.Length = value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            ' Copies element references into the existing array, so the Byte30X entries are shared
            ' with the caller's array.
            Array.Copy(value, Me.m_sText, value.Length)
        End Set
    End Property

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary> Initialize current instance of <see cref='UMfuellungsEingabeX'/> with values from <see cref='Byte'/>() </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMfuellungsEingabeX'/> from</param>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim zStream As New ArchiveStream(transformation)
        Try
            ' Fields are read in the same order Serialize writes them. Each cast sub-object is
            ' filled in place.
            Utility.Deserialize(zStream, CType(sStandard, ITransformable))
            Utility.Deserialize(zStream, sFehlerKz)
            Utility.Deserialize(zStream, sChByte)
            Utility.Deserialize(zStream, CType(sKosten, ITransformable))
            Utility.Deserialize(zStream, sModus)
            Utility.Deserialize(zStream, CType(sModell, ITransformable))
            Utility.Deserialize(zStream, CType(sSkizze, ITransformable))
            Utility.Deserialize(zStream, sVerglOrt)
            ' The cast to ITransformable() is the same array, so the entries this record holds are
            ' filled.
            Utility.Deserialize(zStream, CType(sText, ITransformable()))
        Finally
            zStream.Flush()
            zStream.Close()
        End Try
    End Sub

    ''' <summary> Clone current instance of <see cref="UMfuellungsEingabeX"/></summary>
    Public Overloads Function Clone() As UMfuellungsEingabeX Implements ISimpleCloneable(Of UMfuellungsEingabeX).Clone
        Dim new_instance As New UMfuellungsEingabeX
        new_instance.sStandard = sStandard.Clone()
        new_instance.sFehlerKz = sFehlerKz
        new_instance.sChByte = sChByte
        new_instance.sKosten = sKosten.Clone()
        new_instance.sModus = sModus
        new_instance.sModell = sModell.Clone()
        new_instance.sSkizze = sSkizze.Clone()
        new_instance.sVerglOrt = sVerglOrt
        ' Fills the new instance's own array rather than assigning this one, keeping the two
        ' records' arrays separate.
        Utility.Clone(Of Byte30X)(sText, new_instance.sText)
        Return new_instance
    End Function

    ''' <summary> Evaluate resulting size of current instance of <see cref='UMfuellungsEingabeX'/> </summary>
    ''' <returns><see cref='Integer'/> </returns>
    ''' <remarks>implements on top-level</remarks>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Must match the fields Serialize writes, because the result sizes the stream there.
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

    ''' <summary> Transform current instance of <see cref='UMfuellungsEingabeX'/> to <see cref='Byte'/>() </summary>
    ''' <returns><see cref='Byte'/>() from current <see cref='UMfuellungsEingabeX'/></returns>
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
