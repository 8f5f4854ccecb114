' Holds one fixed-layout record of Byte2 and Byte4 values, including two three-element Byte4
' arrays, and converts it to and from a byte array through the Utility helpers and ArchiveStream.
' Serialize sizes its stream with SizeOf and writes the fields in declaration order. Deserialize
' reads them back in that same order into the instances the object already holds, so the three
' methods must list the fields identically. Clone builds a fresh instance through the
' parameterless constructor and copies each field through its own Clone or, for arrays,
' Utility.Clone. Setters reject Nothing, and array setters also reject a wrong length.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMTMKzusatzlicht
    Implements ISimpleCloneable(Of UMTMKzusatzlicht), ITransformable

#Region "Fields"
    ''' <summary>
    ''' Every scalar field starts with its own instance, and the setters refuse Nothing, so the
    ''' getters never return Nothing.
    ''' </summary>
    Private m_iSatzart As Byte2 = New Byte2()
    Private m_iLgType As Byte2 = New Byte2()
    ''' <summary>
    ''' Upper bound 2 gives three entries. The array object itself is kept for the life of the
    ''' instance, because the eX setter copies into it rather than replacing it.
    ''' </summary>
    Private m_eX As Byte4() = New Byte4(2) {}
    Private m_eVs As Byte4() = New Byte4(2) {}
    Private m_eRadius As Byte4 = New Byte4()
    Private m_eMpx As Byte4 = New Byte4()
    Private m_eMpy As Byte4 = New Byte4()
    Private m_eZapfen As Byte4 = New Byte4()
    Private m_iDrehRichtung As Byte2 = New Byte2()
    Private m_iArtSeite As Byte2 = New Byte2()
#End Region '--------------------------------------------------------------------

#Region "Constructors"
    ''' <summary>
    ''' Runs Utility.Initialize on both arrays before anything uses them. The transformation
    ''' constructor and Clone both go through this constructor, so their arrays are prepared the
    ''' same way.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(eX)
        Utility.Initialize(eVs)
    End Sub

    Public Sub New(ByVal transformation() As Byte)
        Me.New()
        ' Overwrites the fields prepared by Me.New() with values read from the bytes, in the order
        ' Deserialize lists them.
        Deserialize(transformation)
    End Sub
    ''' <summary>
    ''' Reported by the Version property. The Serialize shown here writes only the fields, not this
    ''' number.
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
            ' Each scalar setter rejects Nothing and then stores the passed instance itself. A
            ' caller that later changes that object therefore changes this record too.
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
    Public Property eX() As Byte4()
        Get
            Return m_eX
        End Get
        Set(ByVal value As Byte4())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Length must match exactly. A four-element array throws ArgumentOutOfRangeException,
            ' while a three-element one is copied into the existing m_eX, so anyone holding the
            ' old array reference sees the new entries.
            If m_eX.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Array.Copy copies element references, so this record and the passed array share the
            ' same Byte4 instances afterwards.
            Array.Copy(value, m_eX, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the eVs.
    ''' </summary>
    ''' <value>The eVs.</value>
    Public Property eVs() As Byte4()
        Get
            Return m_eVs
        End Get
        Set(ByVal value As Byte4())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Same rule as eX: exactly three entries, copied into the existing m_eVs.
            If m_eVs.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_eVs, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the eRadius.
    ''' </summary>
    ''' <value>The eRadius.</value>
    Public Property eRadius() As Byte4
        Get
            Return m_eRadius
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_eRadius = value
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
    ''' Gets or sets the eZapfen.
    ''' </summary>
    ''' <value>The eZapfen.</value>
    Public Property eZapfen() As Byte4
        Get
            Return m_eZapfen
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_eZapfen = value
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
    ''' Gets or sets the iArtSeite.
    ''' </summary>
    ''' <value>The iArtSeite.</value>
    Public Property iArtSeite() As Byte2
        Get
            Return m_iArtSeite
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_iArtSeite = value
        End Set
    End Property
#End Region '--------------------------------------------------------------------

#Region "ITransformable Interface"
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return UMTMKzusatzlicht.s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        ' Wraps the incoming bytes and reads each field from the stream in turn. The order below
        ' is the byte layout and must stay identical to Serialize and SizeOf, or every later field
        ' is read from the wrong place.
        Dim stream As ArchiveStream = New ArchiveStream(transformation)
        Try
            ' scalars
            Utility.Deserialize(stream, DirectCast(iSatzart, ITransformable))
            Utility.Deserialize(stream, DirectCast(iLgType, ITransformable))
            ' arrays
            Utility.Deserialize(stream, DirectCast(eX, ITransformable()))
            Utility.Deserialize(stream, DirectCast(eVs, ITransformable()))
            ' From here single Byte4 and Byte2 values follow again, still in declaration order.
            Utility.Deserialize(stream, DirectCast(eRadius, ITransformable))
            Utility.Deserialize(stream, DirectCast(eMpx, ITransformable))
            Utility.Deserialize(stream, DirectCast(eMpy, ITransformable))
            Utility.Deserialize(stream, DirectCast(eZapfen, ITransformable))
            Utility.Deserialize(stream, DirectCast(iDrehRichtung, ITransformable))
            Utility.Deserialize(stream, DirectCast(iArtSeite, ITransformable))
        Finally
            ' Flush and Close run in Finally, so the stream is closed even when a field fails to
            ' read; the exception still reaches the caller.
            stream.Flush()
            stream.Close()
        End Try
    End Sub
#End Region '--------------------------------------------------------------------

#Region "ISimpleCloneable Interface"
    Public Function Clone() As UMTMKzusatzlicht Implements ISimpleCloneable(Of UMTMKzusatzlicht).Clone
        ' The new instance comes from the parameterless constructor, so its arrays are already
        ' prepared by Utility.Initialize before Utility.Clone copies into them.
        Dim result As UMTMKzusatzlicht = New UMTMKzusatzlicht()

        ' scalars
        result.iSatzart = iSatzart.Clone()
        result.iLgType = iLgType.Clone()
        ' arrays
        Utility.Clone(eX, result.eX)
        Utility.Clone(eVs, result.eVs)
        result.eRadius = eRadius.Clone()
        result.eMpx = eMpx.Clone()
        result.eMpy = eMpy.Clone()
        result.eZapfen = eZapfen.Clone()
        result.iDrehRichtung = iDrehRichtung.Clone()
        result.iArtSeite = iArtSeite.Clone()

        Return result
    End Function
#End Region '--------------------------------------------------------------------

#Region "ISerializable Interface"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Sums what Utility reports for each field, with the same field list and order as
        ' Serialize. Serialize uses this total to size its stream.
        Dim size As Integer = 0

        ' scalars
        size += Utility.SizeOf(DirectCast(iSatzart, ITransformable))
        size += Utility.SizeOf(DirectCast(iLgType, ITransformable))
        ' arrays
        size += Utility.SizeOf(DirectCast(eX, ITransformable()))
        size += Utility.SizeOf(DirectCast(eVs, ITransformable()))
        size += Utility.SizeOf(DirectCast(eRadius, ITransformable))
        size += Utility.SizeOf(DirectCast(eMpx, ITransformable))
        size += Utility.SizeOf(DirectCast(eMpy, ITransformable))
        size += Utility.SizeOf(DirectCast(eZapfen, ITransformable))
        size += Utility.SizeOf(DirectCast(iDrehRichtung, ITransformable))
        size += Utility.SizeOf(DirectCast(iArtSeite, ITransformable))

        Return size
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim data As Byte() = Nothing

        ' The stream is created with SizeOf() as its size, so a field added here must also be
        ' added to SizeOf and Deserialize.
        Dim stream As ArchiveStream = New ArchiveStream(SizeOf())
        Try
            ' scalars
            stream.WriteBytes(Utility.Serialize(DirectCast(iSatzart, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(iLgType, ITransformable)))
            ' arrays
            stream.WriteBytes(Utility.Serialize(DirectCast(eX, ITransformable())))
            stream.WriteBytes(Utility.Serialize(DirectCast(eVs, ITransformable())))
            stream.WriteBytes(Utility.Serialize(DirectCast(eRadius, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(eMpx, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(eMpy, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(eZapfen, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(iDrehRichtung, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(iArtSeite, ITransformable)))
            ' Copies the written bytes out before Finally closes the stream.
            data = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try

        ' A failed write propagates its exception after Finally, so callers get either the full
        ' byte array or an exception.
        Return data
    End Function
#End Region '--------------------------------------------------------------------

End Class
End Namespace
