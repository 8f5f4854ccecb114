' Holds a Byte2 value snr and two plain Byte values, and converts them to and from a byte array
' through the Utility helpers and ArchiveStream. UMTpfostensuchkriterien holds four of these in
' its such array. SizeOf, Serialize and Deserialize handle snr, lgrz and rgrz in that order, which
' is the byte layout.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMTpfostenanschluss
    Implements ISimpleCloneable(Of UMTpfostenanschluss), ITransformable

#Region "Fields"
    Private m_snr As Byte2 = New Byte2()
    ''' <summary>
    ''' A plain Byte that defaults to 0 and needs no Nothing check, unlike snr.
    ''' </summary>
    Private m_lgrz As Byte
    Private m_rgrz As Byte
#End Region '--------------------------------------------------------------------

#Region "Constructors"
    Public Sub New()
    End Sub

    Public Sub New(ByVal transformation() As Byte)
        ' Field initializers still run without Me.New(), so snr already holds an instance when
        ' Deserialize reads into it.
        Deserialize(transformation)
    End Sub
    ''' <summary>
    ''' Returned by Version; Serialize writes only the fields.
    ''' </summary>
    Private Const s_Version As Integer = 1

#End Region '--------------------------------------------------------------------

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the snr.
    ''' </summary>
    ''' <value>The snr.</value>
    Public Property snr() As Byte2
        Get
            Return m_snr
        End Get
        Set(ByVal value As Byte2)
            ' Rejects Nothing and stores the passed instance itself.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_snr = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the lgrz.
    ''' </summary>
    ''' <value>The lgrz.</value>
    Public Property lgrz() As Byte
        Get
            Return m_lgrz
        End Get
        Set(ByVal value As Byte)
            m_lgrz = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the rgrz.
    ''' </summary>
    ''' <value>The rgrz.</value>
    Public Property rgrz() As Byte
        Get
            Return m_rgrz
        End Get
        Set(ByVal value As Byte)
            m_rgrz = value
        End Set
    End Property
#End Region '--------------------------------------------------------------------

#Region "ITransformable Interface"
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return UMTpfostenanschluss.s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream As ArchiveStream = New ArchiveStream(transformation)
        Try
            ' scalars
            Utility.Deserialize(stream, DirectCast(snr, ITransformable))
            ' lgrz and rgrz are handed to Utility as Byte values, not through an ITransformable
            ' cast like snr.
            Utility.Deserialize(stream, lgrz)
            Utility.Deserialize(stream, rgrz)
        Finally
            ' Finally closes the stream even when a read fails; the exception still propagates.
            stream.Flush()
            stream.Close()
        End Try
    End Sub
#End Region '--------------------------------------------------------------------

#Region "ISimpleCloneable Interface"
    Public Function Clone() As UMTpfostenanschluss Implements ISimpleCloneable(Of UMTpfostenanschluss).Clone
        Dim result As UMTpfostenanschluss = New UMTpfostenanschluss()

        ' scalars
        result.snr = snr.Clone()
        ' Byte is a value type, so plain assignment copies it; only snr needs Clone.
        result.lgrz = lgrz
        result.rgrz = rgrz

        Return result
    End Function
#End Region '--------------------------------------------------------------------

#Region "ISerializable Interface"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim size As Integer = 0

        ' scalars
        size += Utility.SizeOf(DirectCast(snr, ITransformable))
        ' Must list the same fields, in the same order, as Serialize, since Serialize sizes its
        ' stream with this total.
        size += Utility.SizeOf(lgrz)
        size += Utility.SizeOf(rgrz)

        Return size
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim data As Byte() = Nothing

        ' Writes snr, lgrz and rgrz in Deserialize's order into a stream sized by SizeOf(), then
        ' copies the bytes out before Finally closes it.
        Dim stream As ArchiveStream = New ArchiveStream(SizeOf())
        Try
            ' scalars
            stream.WriteBytes(Utility.Serialize(DirectCast(snr, ITransformable)))
            stream.WriteBytes(Utility.Serialize(lgrz))
            stream.WriteBytes(Utility.Serialize(rgrz))
            data = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return data
    End Function
#End Region '--------------------------------------------------------------------

End Class
End Namespace
