' Holds a Byte kz, a Byte2 pnr and a four-entry array of UMTpfostenanschlussX records, with the
' same layout as UMTpfostensuchkriterien. It converts the set to and from a byte array through the
' Utility helpers and ArchiveStream, passing the nested records as an ITransformable() array.
' SizeOf, Serialize and Deserialize walk kz, pnr and such in that order. Clone copies into the
' array its new instance's constructor prepared.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMTpfostensuchkriterienX
    Implements ISimpleCloneable(Of UMTpfostensuchkriterienX), ITransformable

#Region "Fields"
    ''' <summary>
    ''' Plain Byte that starts at 0 and is the first value in the byte layout.
    ''' </summary>
    Private m_kz As Byte
    Private m_pnr As Byte2 = New Byte2()
    ''' <summary>
    ''' Upper bound 3, so four entries, each Nothing until a constructor runs. Casting
    ''' this array to ITransformable() relies on array covariance and keeps the same array. Storing
    ''' anything other than an UMTpfostenanschlussX through the cast throws
    ''' ArrayTypeMismatchException.
    ''' </summary>
    Private m_such As UMTpfostenanschlussX() = New UMTpfostenanschlussX(3) {}
#End Region '--------------------------------------------------------------------

#Region "Constructors"
    Public Sub New()
        ' Runs Utility.Initialize on such before any other member touches it.
        Utility.Initialize(such)
    End Sub

    Public Sub New(ByVal transformation() As Byte)
        ' Prepares such exactly as the parameterless constructor does, then reads the bytes over
        ' it.
        Utility.Initialize(such)
        Deserialize(transformation)
    End Sub
    ''' <summary>
    ''' Returned by Version; the Serialize shown here writes only the fields.
    ''' </summary>
    Private Const s_Version As Integer = 1

#End Region '--------------------------------------------------------------------

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the kz.
    ''' </summary>
    ''' <value>The kz.</value>
    Public Property kz() As Byte
        Get
            Return m_kz
        End Get
        Set(ByVal value As Byte)
            m_kz = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the pnr.
    ''' </summary>
    ''' <value>The pnr.</value>
    Public Property pnr() As Byte2
        Get
            Return m_pnr
        End Get
        Set(ByVal value As Byte2)
            ' Refuses Nothing and keeps the passed instance itself.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_pnr = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the such.
    ''' </summary>
    ''' <value>The such.</value>
    Public Property such() As UMTpfostenanschlussX()
        Get
            Return m_such
        End Get
        Set(ByVal value As UMTpfostenanschlussX())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Length must equal four. Matching arrays have their element references copied in, so
            ' the passed UMTpfostenanschlussX objects are shared with this record.
            If m_such.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_such, value.Length)
        End Set
    End Property
#End Region '--------------------------------------------------------------------

#Region "ITransformable Interface"
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return UMTpfostensuchkriterienX.s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        ' Reads kz, pnr and then such. This matches Serialize's write order, which is the byte
        ' layout.
        Dim stream As ArchiveStream = New ArchiveStream(transformation)
        Try
            ' scalars
            Utility.Deserialize(stream, kz)
            Utility.Deserialize(stream, DirectCast(pnr, ITransformable))
            ' arrays
            Utility.Deserialize(stream, DirectCast(such, ITransformable()))
        Finally
            ' The stream is closed in Finally, so a failed read still releases it before the
            ' exception propagates.
            stream.Flush()
            stream.Close()
        End Try
    End Sub
#End Region '--------------------------------------------------------------------

#Region "ISimpleCloneable Interface"
    Public Function Clone() As UMTpfostensuchkriterienX Implements ISimpleCloneable(Of UMTpfostensuchkriterienX).Clone
        ' Created through the parameterless constructor, so its such array is already prepared for
        ' Utility.Clone.
        Dim result As UMTpfostensuchkriterienX = New UMTpfostensuchkriterienX()

        ' scalars
        result.kz = kz
        ' Only pnr needs Clone; kz is a Byte and copies by assignment.
        result.pnr = pnr.Clone()
        ' arrays
        Utility.Clone(such, result.such)

        Return result
    End Function
#End Region '--------------------------------------------------------------------

#Region "ISerializable Interface"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Covers kz, pnr and such in Serialize's order; Serialize sizes its stream with this
        ' total.
        Dim size As Integer = 0

        ' scalars
        size += Utility.SizeOf(kz)
        size += Utility.SizeOf(DirectCast(pnr, ITransformable))
        ' arrays
        size += Utility.SizeOf(DirectCast(such, ITransformable()))

        Return size
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim data As Byte() = Nothing

        ' Sized by SizeOf(), then filled in Deserialize's order.
        Dim stream As ArchiveStream = New ArchiveStream(SizeOf())
        Try
            ' scalars
            stream.WriteBytes(Utility.Serialize(kz))
            stream.WriteBytes(Utility.Serialize(DirectCast(pnr, ITransformable)))
            ' arrays
            stream.WriteBytes(Utility.Serialize(DirectCast(such, ITransformable())))
            ' Copies the bytes out before Finally closes the stream.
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
