' Holds one fixed-layout record of Byte2, Byte4 and Byte1 values, including three 2 by 2 arrays,
' and converts it to and from a byte array through the Utility helpers and ArchiveStream. SizeOf,
' Serialize and Deserialize walk the same field list in declaration order: the three methods must
' agree, or every later field is read from the wrong place. Clone starts from a parameterless
' instance, whose arrays are already prepared, and copies each field into it. The array properties
' accept only arrays of the same total length and copy into the existing arrays.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMTMKzusatzsegment
    Implements ISimpleCloneable(Of UMTMKzusatzsegment), ITransformable

#Region "Fields"
    Private m_iSatzart As Byte2 = New Byte2()
    Private m_iLgType As Byte2 = New Byte2()
    ''' <summary>
    ''' Bounds (1, 1) give a 2 by 2 array, four entries in total. The array is never replaced after
    ''' construction, only copied into by its setter.
    ''' </summary>
    Private m_eX As Byte4(,) = New Byte4(1, 1) {}
    Private m_eVs As Byte4(,) = New Byte4(1, 1) {}
    ''' <summary>
    ''' Also 2 by 2, but holding Byte2 values where eX and eVs hold Byte4.
    ''' </summary>
    Private m_iNr As Byte2(,) = New Byte2(1, 1) {}
    Private m_eMpx As Byte4 = New Byte4()
    Private m_eMpy As Byte4 = New Byte4()
    Private m_eAussenRadius As Byte4 = New Byte4()
    Private m_eInnenRadius As Byte4 = New Byte4()
    Private m_iDrehRichtung As Byte2 = New Byte2()
    ''' <summary>
    ''' Its setter, unlike the others in this class, has no Nothing check.
    ''' </summary>
    Private m_sBogenGedreht As Byte1 = New Byte1()
#End Region '--------------------------------------------------------------------

#Region "Constructors"
    ''' <summary>
    ''' Prepares all three rank-2 arrays with Utility.Initialize before Deserialize or Clone use
    ''' them.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(eX)
        Utility.Initialize(eVs)
        Utility.Initialize(iNr)
    End Sub

    Public Sub New(ByVal transformation() As Byte)
        Me.New()
        ' Reads the bytes over the fields set up by Me.New(), in Deserialize's order.
        Deserialize(transformation)
    End Sub
    ''' <summary>
    ''' Returned by Version. The Serialize shown here writes only the fields, not this number.
    ''' </summary>
    Private Const s_Version As Integer = 1

#End Region '--------------------------------------------------------------------

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the iSatzart.
    ''' </summary>
    ''' <value>The iSatzart.</value>
    Public Property iSatzart() As Byte2
        Get
            Return m_iSatzart
        End Get
        Set(ByVal value As Byte2)
            ' Scalar setters reject Nothing and keep the passed instance itself, so changes made
            ' later through another reference show up here.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_iSatzart = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the iLgType.
    ''' </summary>
    ''' <value>The iLgType.</value>
    Public Property iLgType() As Byte2
        Get
            Return m_iLgType
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_iLgType = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the eX.
    ''' </summary>
    ''' <value>The eX.</value>
    Public Property eX() As Byte4(,)
        Get
            Return m_eX
        End Get
        Set(ByVal value As Byte4(,))
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The check compares total element counts, not shapes. A Byte4(3, 0) array has Length
            ' 4 and passes; Array.Copy then fills m_eX in row-major order, so its [0,0], [1,0],
            ' [2,0], [3,0] land in [0,0], [0,1], [1,0], [1,1].
            If m_eX.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Copies element references into the existing array, so the passed array and this one
            ' then share the same Byte4 instances.
            Array.Copy(value, m_eX, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the eVs.
    ''' </summary>
    ''' <value>The eVs.</value>
    Public Property eVs() As Byte4(,)
        Get
            Return m_eVs
        End Get
        Set(ByVal value As Byte4(,))
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eVs.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Same total-length rule as eX: four elements, copied into the existing m_eVs.
            Array.Copy(value, m_eVs, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the iNr.
    ''' </summary>
    ''' <value>The iNr.</value>
    Public Property iNr() As Byte2(,)
        Get
            Return m_iNr
        End Get
        Set(ByVal value As Byte2(,))
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' iNr follows the same rule: any rank-2 Byte2 array with four elements is accepted and
            ' copied row by row.
            If m_iNr.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iNr, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the eMpx.
    ''' </summary>
    ''' <value>The eMpx.</value>
    Public Property eMpx() As Byte4
        Get
            Return m_eMpx
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_eMpx = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the eMpy.
    ''' </summary>
    ''' <value>The eMpy.</value>
    Public Property eMpy() As Byte4
        Get
            Return m_eMpy
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_eMpy = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the eAussenRadius.
    ''' </summary>
    ''' <value>The eAussenRadius.</value>
    Public Property eAussenRadius() As Byte4
        Get
            Return m_eAussenRadius
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_eAussenRadius = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the eInnenRadius.
    ''' </summary>
    ''' <value>The eInnenRadius.</value>
    Public Property eInnenRadius() As Byte4
        Get
            Return m_eInnenRadius
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_eInnenRadius = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the iDrehRichtung.
    ''' </summary>
    ''' <value>The iDrehRichtung.</value>
    Public Property iDrehRichtung() As Byte2
        Get
            Return m_iDrehRichtung
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_iDrehRichtung = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the sBogenGedreht.
    ''' </summary>
    ''' <value>The sBogenGedreht.</value>
    Public Property sBogenGedreht() As Byte1
        Get
            Return m_sBogenGedreht
        End Get
        Set(ByVal value As Byte1)
            ' Stores whatever is passed, including Nothing.
            m_sBogenGedreht = value
        End Set
    End Property
#End Region '--------------------------------------------------------------------

#Region "ITransformable Interface"
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return UMTMKzusatzsegment.s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        ' Reads each field from the stream in declaration order. This order is the byte layout
        ' shared with Serialize and SizeOf.
        Dim stream As ArchiveStream = New ArchiveStream(transformation)
        Try
            ' scalars
            Utility.Deserialize(stream, DirectCast(iSatzart, ITransformable))
            Utility.Deserialize(stream, DirectCast(iLgType, ITransformable))
            ' arrays
            Utility.Deserialize(stream, DirectCast(eX, ITransformable(,)))
            ' The rank-2 arrays are handed to Utility as ITransformable(,), so the element order
            ' inside each is whatever Utility uses for rank-2 arrays. Serialize and SizeOf pass
            ' them the same way.
            Utility.Deserialize(stream, DirectCast(eVs, ITransformable(,)))
            Utility.Deserialize(stream, DirectCast(iNr, ITransformable(,)))
            ' Single values follow again after the three arrays.
            Utility.Deserialize(stream, DirectCast(eMpx, ITransformable))
            Utility.Deserialize(stream, DirectCast(eMpy, ITransformable))
            Utility.Deserialize(stream, DirectCast(eAussenRadius, ITransformable))
            Utility.Deserialize(stream, DirectCast(eInnenRadius, ITransformable))
            Utility.Deserialize(stream, DirectCast(iDrehRichtung, ITransformable))
            ' sBogenGedreht is read last and must stay last to match Serialize.
            Utility.Deserialize(stream, DirectCast(sBogenGedreht, ITransformable))
        Finally
            ' Finally closes the stream whether or not a read fails; a failure still propagates to
            ' the caller.
            stream.Flush()
            stream.Close()
        End Try
    End Sub
#End Region '--------------------------------------------------------------------

#Region "ISimpleCloneable Interface"
    Public Function Clone() As UMTMKzusatzsegment Implements ISimpleCloneable(Of UMTMKzusatzsegment).Clone
        ' The parameterless constructor has already run Utility.Initialize on eX, eVs and iNr, so
        ' Utility.Clone has target arrays to copy into.
        Dim result As UMTMKzusatzsegment = New UMTMKzusatzsegment()

        ' scalars
        result.iSatzart = iSatzart.Clone()
        result.iLgType = iLgType.Clone()
        ' arrays
        Utility.Clone(eX, result.eX)
        Utility.Clone(eVs, result.eVs)
        ' iNr is cloned like the two Byte4 arrays, into the array the new instance already owns.
        Utility.Clone(iNr, result.iNr)
        result.eMpx = eMpx.Clone()
        result.eMpy = eMpy.Clone()
        result.eAussenRadius = eAussenRadius.Clone()
        result.eInnenRadius = eInnenRadius.Clone()
        result.iDrehRichtung = iDrehRichtung.Clone()
        ' Cloned through Byte1's own Clone, like the other scalars.
        result.sBogenGedreht = sBogenGedreht.Clone()

        Return result
    End Function
#End Region '--------------------------------------------------------------------

#Region "ISerializable Interface"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Adds up each field's size in Serialize's order. Serialize sizes its stream with this
        ' total, so both must list the same fields.
        Dim size As Integer = 0

        ' scalars
        size += Utility.SizeOf(DirectCast(iSatzart, ITransformable))
        size += Utility.SizeOf(DirectCast(iLgType, ITransformable))
        ' arrays
        size += Utility.SizeOf(DirectCast(eX, ITransformable(,)))
        size += Utility.SizeOf(DirectCast(eVs, ITransformable(,)))
        size += Utility.SizeOf(DirectCast(iNr, ITransformable(,)))
        size += Utility.SizeOf(DirectCast(eMpx, ITransformable))
        size += Utility.SizeOf(DirectCast(eMpy, ITransformable))
        size += Utility.SizeOf(DirectCast(eAussenRadius, ITransformable))
        size += Utility.SizeOf(DirectCast(eInnenRadius, ITransformable))
        size += Utility.SizeOf(DirectCast(iDrehRichtung, ITransformable))
        size += Utility.SizeOf(DirectCast(sBogenGedreht, ITransformable))

        Return size
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim data As Byte() = Nothing

        ' The stream is created with SizeOf() as its size before any field is written.
        Dim stream As ArchiveStream = New ArchiveStream(SizeOf())
        Try
            ' scalars
            stream.WriteBytes(Utility.Serialize(DirectCast(iSatzart, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(iLgType, ITransformable)))
            ' arrays
            stream.WriteBytes(Utility.Serialize(DirectCast(eX, ITransformable(,))))
            stream.WriteBytes(Utility.Serialize(DirectCast(eVs, ITransformable(,))))
            stream.WriteBytes(Utility.Serialize(DirectCast(iNr, ITransformable(,))))
            stream.WriteBytes(Utility.Serialize(DirectCast(eMpx, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(eMpy, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(eAussenRadius, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(eInnenRadius, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(iDrehRichtung, ITransformable)))
            ' The Byte1 value is written last, matching its place in Deserialize and SizeOf.
            stream.WriteBytes(Utility.Serialize(DirectCast(sBogenGedreht, ITransformable)))
            ' Copies the bytes out before Finally closes the stream.
            data = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try

        ' Reached only when every write succeeded; otherwise the exception propagates after
        ' Finally.
        Return data
    End Function
#End Region '--------------------------------------------------------------------

End Class
End Namespace
