' Holds two Byte2 values and a six-entry Byte2 array, and converts them to and from a byte array
' through the Utility helpers and ArchiveStream. SizeOf, Serialize and Deserialize handle iWas,
' iChanged and iId in that order, which is the byte layout. Clone starts from a parameterless
' instance, whose iId array was prepared with Utility.Initialize, and copies into it. The iId
' setter accepts only a six-element array and copies it into the existing one.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMTprfchange
    Implements ISimpleCloneable(Of UMTprfchange), ITransformable

#Region "Fields"
    Private m_iWas As Byte2 = New Byte2()
    Private m_iChanged As Byte2 = New Byte2()
    ''' <summary>
    ''' Upper bound 5 gives six entries. The array object is kept for the life of the instance,
    ''' since the setter copies into it.
    ''' </summary>
    Private m_iId As Byte2() = New Byte2(5) {}
#End Region '--------------------------------------------------------------------

#Region "Constructors"
    Public Sub New()
        ' Prepares iId with Utility.Initialize so Clone has a target array.
        Utility.Initialize(iId)
    End Sub

    Public Sub New(ByVal transformation() As Byte)
        ' Hands the bytes to Deserialize, which reads iWas, iChanged and then iId.
        Deserialize(transformation)
    End Sub
    ''' <summary>
    ''' Returned by Version; Serialize writes only the fields.
    ''' </summary>
    Private Const s_Version As Integer = 1

#End Region '--------------------------------------------------------------------

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the iWas.
    ''' </summary>
    ''' <value>The iWas.</value>
    Public Property iWas() As Byte2
        Get
            Return m_iWas
        End Get
        Set(ByVal value As Byte2)
            ' Rejects Nothing and stores the passed instance itself, not a copy.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_iWas = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the iChanged.
    ''' </summary>
    ''' <value>The iChanged.</value>
    Public Property iChanged() As Byte2
        Get
            Return m_iChanged
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_iChanged = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the iId.
    ''' </summary>
    ''' <value>The iId.</value>
    Public Property iId() As Byte2()
        Get
            Return m_iId
        End Get
        Set(ByVal value As Byte2())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Exactly six entries. A seven-element array throws ArgumentOutOfRangeException, while
            ' a six-element one has its references copied into m_iId.
            If m_iId.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iId, value.Length)
        End Set
    End Property
#End Region '--------------------------------------------------------------------

#Region "ITransformable Interface"
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return UMTprfchange.s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        ' Reads iWas, iChanged and then the six iId entries. This order must stay identical to
        ' Serialize and SizeOf.
        Dim stream As ArchiveStream = New ArchiveStream(transformation)
        Try
            ' scalars
            Utility.Deserialize(stream, DirectCast(iWas, ITransformable))
            Utility.Deserialize(stream, DirectCast(iChanged, ITransformable))
            ' arrays
            Utility.Deserialize(stream, DirectCast(iId, ITransformable()))
        Finally
            ' Finally closes the stream even when a read fails; the exception still reaches the
            ' caller.
            stream.Flush()
            stream.Close()
        End Try
    End Sub
#End Region '--------------------------------------------------------------------

#Region "ISimpleCloneable Interface"
    Public Function Clone() As UMTprfchange Implements ISimpleCloneable(Of UMTprfchange).Clone
        ' The parameterless constructor has already run Utility.Initialize on iId, giving
        ' Utility.Clone an array to copy into.
        Dim result As UMTprfchange = New UMTprfchange()

        ' scalars
        result.iWas = iWas.Clone()
        ' Scalars are assigned through the properties, so the cloned values pass the Nothing
        ' check.
        result.iChanged = iChanged.Clone()
        ' arrays
        Utility.Clone(iId, result.iId)

        Return result
    End Function
#End Region '--------------------------------------------------------------------

#Region "ISerializable Interface"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Sums the two scalars and the iId array in Serialize's order; Serialize sizes its stream
        ' with this total.
        Dim size As Integer = 0

        ' scalars
        size += Utility.SizeOf(DirectCast(iWas, ITransformable))
        size += Utility.SizeOf(DirectCast(iChanged, ITransformable))
        ' arrays
        size += Utility.SizeOf(DirectCast(iId, ITransformable()))

        Return size
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim data As Byte() = Nothing

        ' Sized by SizeOf() before any write.
        Dim stream As ArchiveStream = New ArchiveStream(SizeOf())
        Try
            ' scalars
            stream.WriteBytes(Utility.Serialize(DirectCast(iWas, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(iChanged, ITransformable)))
            ' arrays
            stream.WriteBytes(Utility.Serialize(DirectCast(iId, ITransformable())))
            ' Copies the bytes out before Finally closes the stream.
            data = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try

        ' Returned only after every write succeeded; a failure propagates after Finally.
        Return data
    End Function
#End Region '--------------------------------------------------------------------

End Class
End Namespace
