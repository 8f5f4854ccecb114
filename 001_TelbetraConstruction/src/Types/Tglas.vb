Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' A structure of type TGLAS which contains basic information of TCS-V Glas.
''' </summary>
Public NotInheritable Class Tglas
    Implements ISimpleCloneable(Of Tglas), ITransformable
#Region "Constants"
    ''' <summary>
    ''' Reported through the Version property. It is the only version marker this class holds for
    ''' the byte layout that Serialize writes and Deserialize reads.
    ''' </summary>
    Private Const s_Version As Integer = 1
#End Region

#Region "Members"
    ' Code.
    Private m_kz As Char
    ' Sort.
    Private m_sMerkKz As Char
    ' Field.
    Private m_feldnr As Short
    ' Glass Form.
    Private m_iForm As Short
    ' No.
    Private m_aptr As Short
    ' Product Line No.
    Private m_wptr As Short
    ' Width.
    Private m_breite As Single
    ' Height.
    Private m_hoehe As Single
    ' Alignment Element Numbers.
    Private m_klick As New echtkoord
    ' Model Type.
    Private m_tModell As New Modelltyp
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(transformation As Byte())
        MyBase.New()

        ' klick and tModell are created by their field initializers before this call, so
        ' Deserialize receives a record whose nested objects already exist.
        Deserialize(transformation)
    End Sub
#End Region

#Region "Properties"
    Public Property kz() As Char
        Get
            Return m_kz
        End Get
        Set(value As Char)
            m_kz = value
        End Set
    End Property

    Public Property sMerkKz() As Char
        Get
            Return m_sMerkKz
        End Get
        Set(value As Char)
            m_sMerkKz = value
        End Set
    End Property

    Public Property feldnr() As Short
        Get
            Return m_feldnr
        End Get
        Set(value As Short)
            m_feldnr = value
        End Set
    End Property

    Public Property iForm() As Short
        Get
            Return m_iForm
        End Get
        Set(value As Short)
            m_iForm = value
        End Set
    End Property

    Public Property aptr() As Short
        Get
            Return m_aptr
        End Get
        Set(value As Short)
            m_aptr = value
        End Set
    End Property

    Public Property wptr() As Short
        Get
            Return m_wptr
        End Get
        Set(value As Short)
            m_wptr = value
        End Set
    End Property

    Public Property breite() As Single
        Get
            Return m_breite
        End Get
        Set(value As Single)
            m_breite = value
        End Set
    End Property

    Public Property hoehe() As Single
        Get
            Return m_hoehe
        End Get
        Set(value As Single)
            m_hoehe = value
        End Set
    End Property

    Public Property klick() As echtkoord
        Get
            Return m_klick
        End Get
        Set(value As echtkoord)
            ' klick is never Nothing, because the field starts with a new instance and this setter
            ' rejects Nothing. Clone, SizeOf and Serialize rely on that when they use it without a
            ' check. The given object is stored as is, so the caller and this record share it.
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_klick = value
        End Set
    End Property

    Public Property tModell() As Modelltyp
        Get
            Return m_tModell
        End Get
        Set(value As Modelltyp)
            ' Same rule as klick: tModell is never Nothing, and the passed object is shared, not
            ' copied.
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_tModell = value
        End Set
    End Property
#End Region

#Region "Methods (Public)"
    ''' <summary>
    ''' The version of the type.
    ''' </summary>
    ''' <value>Version of the type.</value>
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Transforms the binary object into an instance of the type.
    ''' </summary>
    ''' <param name="transformation">
    ''' Binary object in which the instance is serialized.
    ''' </param>
    ''' <exception cref="ArgumentNullException">
    ''' transformation is a null reference.
    ''' </exception>
    ''' <exception cref="ArgumentSizeException">
    ''' The size of transformation is smaller than the size of the type.
    ''' </exception>
    ''' <exception cref="InvalidArgumentException">
    ''' The version of transformation is not supported.
    ''' </exception>
    Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)

        ' Fields are read in exactly the order Serialize writes them. Moving, adding or removing
        ' one here without the same change in Serialize and SizeOf shifts every field after it.
        Try
            ' ----------------------------------------------------------------
            ' Code.
            ' ----------------------------------------------------------------
            Utility.Deserialize(stream, kz)
            Utility.Deserialize(stream, sMerkKz)
            Utility.Deserialize(stream, feldnr)
            Utility.Deserialize(stream, iForm)
            Utility.Deserialize(stream, aptr)
            Utility.Deserialize(stream, wptr)
            Utility.Deserialize(stream, breite)
            Utility.Deserialize(stream, hoehe)
            ' The CType expression is not assignable, so nothing is written back to klick or
            ' tModell. Whatever is read has to go into the instances the record already holds.
            Utility.Deserialize(stream, CType(klick, ITransformable))
            Utility.Deserialize(stream, CType(tModell, ITransformable))
        Finally
            ' Runs also when a read throws, so the stream is closed on every path while the
            ' exception still propagates.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Creates a deep copy of the instance.
    ''' </summary>
    ''' <returns>Deep copy of the instance.</returns>
    Public Function Clone() As Tglas Implements ISimpleCloneable(Of Tglas).Clone
        Dim ret As New Tglas
        ' ----------------------------------------------------------------
        ' Code.
        ' ----------------------------------------------------------------
        ret.kz = kz
        ret.sMerkKz = sMerkKz
        ret.feldnr = feldnr
        ret.iForm = iForm
        ret.aptr = aptr
        ret.wptr = wptr
        ret.breite = breite
        ret.hoehe = hoehe
        ' Both nested objects are cloned rather than shared, so changing the copy's klick or
        ' tModell leaves this record untouched.
        ret.klick = klick.Clone()
        ret.tModell = tModell.Clone()

        Return ret
    End Function

    ''' <summary>
    ''' Returns the size of the type in bytes.
    ''' </summary>
    ''' <returns>Size of the type in bytes.</returns>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Must name the same fields as Serialize, because the result sizes the buffer created
        ' there.
        Return 0 +
            Utility.SizeOf(kz) +
            Utility.SizeOf(sMerkKz) +
            Utility.SizeOf(feldnr) +
            Utility.SizeOf(iForm) +
            Utility.SizeOf(aptr) +
            Utility.SizeOf(wptr) +
            Utility.SizeOf(breite) +
            Utility.SizeOf(hoehe) +
            Utility.SizeOf(CType(klick, ITransformable)) +
            Utility.SizeOf(CType(tModell, ITransformable))
    End Function

    ''' <summary>
    ''' Serializes the instance into a binary object.
    ''' </summary>
    ''' <returns>Binary object with the transformed instance.</returns>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' ----------------------------------------------------------------
        ' Code.
        ' ----------------------------------------------------------------
        Dim archive As New ArchiveStream(SizeOf())
        ' Stays Nothing only when a write throws, and then the exception leaves the method before
        ' Return.
        Dim ret() As Byte = Nothing

        Try
            ' Written in the order Deserialize reads. Each value is serialized on its own and
            ' appended to the archive.
            archive.WriteBytes(Utility.Serialize(kz))
            archive.WriteBytes(Utility.Serialize(sMerkKz))
            archive.WriteBytes(Utility.Serialize(feldnr))
            archive.WriteBytes(Utility.Serialize(iForm))
            archive.WriteBytes(Utility.Serialize(aptr))
            archive.WriteBytes(Utility.Serialize(wptr))
            archive.WriteBytes(Utility.Serialize(breite))
            archive.WriteBytes(Utility.Serialize(hoehe))
            archive.WriteBytes(Utility.Serialize(CType(klick, ITransformable)))
            archive.WriteBytes(Utility.Serialize(CType(tModell, ITransformable)))

            ret = archive.ToArray()
        Finally
            archive.Flush()
            archive.Close()
        End Try

        Return ret
    End Function
#End Region
End Class
End Namespace
