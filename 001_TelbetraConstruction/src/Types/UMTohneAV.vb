' Holds three Byte2 values and converts them to and from a byte array through the Utility helpers
' and ArchiveStream. Serialize, SizeOf and Deserialize handle iArt, iId and iWas in that order,
' which is the byte layout. Clone copies each value through its own Clone.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMTohneAV
    Implements ISimpleCloneable(Of UMTohneAV), ITransformable

#Region "Fields"
    Private m_iArt As Byte2 = New Byte2()
    Private m_iId As Byte2 = New Byte2()
    Private m_iWas As Byte2 = New Byte2()
#End Region '--------------------------------------------------------------------

#Region "Constructors"
    ''' <summary>
    ''' Field initializers already create the three Byte2 instances, so there is nothing more to
    ''' prepare.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal transformation() As Byte)
        ' Field initializers run even without Me.New(), so Deserialize finds an instance in each
        ' of the three fields.
        Deserialize(transformation)
    End Sub
    ''' <summary>
    ''' Returned by Version; Serialize writes only the three fields.
    ''' </summary>
    Private Const s_Version As Integer = 1

#End Region '--------------------------------------------------------------------

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the iArt.
    ''' </summary>
    ''' <value>The iArt.</value>
    Public Property iArt() As Byte2
        Get
            Return m_iArt
        End Get
        Set(ByVal value As Byte2)
            ' Setters reject Nothing and store the passed instance itself, not a copy.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_iArt = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the iId.
    ''' </summary>
    ''' <value>The iId.</value>
    Public Property iId() As Byte2
        Get
            Return m_iId
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_iId = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the iWas.
    ''' </summary>
    ''' <value>The iWas.</value>
    Public Property iWas() As Byte2
        Get
            Return m_iWas
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_iWas = value
        End Set
    End Property
#End Region '--------------------------------------------------------------------

#Region "ITransformable Interface"
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return UMTohneAV.s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        ' Reads iArt, iId and iWas in that order. This must match Serialize and SizeOf.
        Dim stream As ArchiveStream = New ArchiveStream(transformation)
        Try
            ' scalars
            Utility.Deserialize(stream, DirectCast(iArt, ITransformable))
            Utility.Deserialize(stream, DirectCast(iId, ITransformable))
            Utility.Deserialize(stream, DirectCast(iWas, ITransformable))
        Finally
            ' Finally closes the stream even when a read fails; the exception still reaches the
            ' caller.
            stream.Flush()
            stream.Close()
        End Try
    End Sub
#End Region '--------------------------------------------------------------------

#Region "ISimpleCloneable Interface"
    Public Function Clone() As UMTohneAV Implements ISimpleCloneable(Of UMTohneAV).Clone
        ' Each value is cloned through Byte2's Clone and assigned through the property, so it
        ' passes the same Nothing check.
        Dim result As UMTohneAV = New UMTohneAV()

        ' scalars
        result.iArt = iArt.Clone()
        result.iId = iId.Clone()
        result.iWas = iWas.Clone()

        Return result
    End Function
#End Region '--------------------------------------------------------------------

#Region "ISerializable Interface"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Sums the three field sizes in Serialize's order. Serialize uses the total to size its
        ' stream.
        Dim size As Integer = 0

        ' scalars
        size += Utility.SizeOf(DirectCast(iArt, ITransformable))
        size += Utility.SizeOf(DirectCast(iId, ITransformable))
        size += Utility.SizeOf(DirectCast(iWas, ITransformable))

        Return size
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim data As Byte() = Nothing

        ' Sized by SizeOf() before writing; the bytes are copied out with ToArray before Finally
        ' closes the stream.
        Dim stream As ArchiveStream = New ArchiveStream(SizeOf())
        Try
            ' scalars
            stream.WriteBytes(Utility.Serialize(DirectCast(iArt, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(iId, ITransformable)))
            stream.WriteBytes(Utility.Serialize(DirectCast(iWas, ITransformable)))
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
