' Keeps one fixed-layout record and converts it to and from bytes through ArchiveStream and the
' shared Utility helpers. The record has two Byte2 header fields and two two-slot Byte4 arrays, x
' and vs. Serialize, Deserialize, SizeOf and Clone each walk the fields in the same order, and
' that order alone defines the byte layout, so any field added or moved must be changed in all
' four.
Imports Telbetra.Framework.IO
Imports System.IO

Namespace Types
Public NotInheritable Class UMTMKstirnfalz
    Implements ITransformable, ISimpleCloneable(Of UMTMKstirnfalz)

#Region "Satzart-Felder"
    ''' <summary>
    ''' Rejects Nothing and stores the caller's object itself, not a copy, so later changes to that
    ''' object show in this record; lgtype does the same.
    ''' </summary>
    Private m_satzart As New Byte2
    Public Property satzart() As Byte2
        Get
            Return m_satzart
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_satzart = value
        End Set
    End Property

    Private m_lgtype As New Byte2
    Public Property lgtype() As Byte2
        Get
            Return m_lgtype
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_lgtype = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Upper bound 1 gives two slots. The setter throws for any other length, such as a
    ''' three-element array, and otherwise copies the element references into the existing array;
    ''' the getter returns that live array.
    ''' </summary>
    Private m_x(1) As Byte4
    Public Property x() As Byte4()
        Get
            Return m_x
        End Get
        Set(ByVal value As Byte4())
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            If (m_x.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
            Array.Copy(value, m_x, value.Length)
        End Set
    End Property
    Private m_vs(1) As Byte4
    Public Property vs() As Byte4()
        Get
            Return m_vs
        End Get
        Set(ByVal value As Byte4())
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            If (m_vs.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
            Array.Copy(value, m_vs, value.Length)
        End Set
    End Property

    Public Sub New()
        Utility.Initialize(Me.x)
        Utility.Initialize(Me.vs)
    End Sub
    Public Sub New(ByVal transformation As Byte())
        Me.Deserialize(transformation)
    End Sub
#Region "ITransformable"
    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
    ''' <summary>
    ''' Reads the fields in the order Serialize writes them. Finally flushes and closes the stream
    ''' even when a read throws, and the exception still reaches the caller.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream = New ArchiveStream(transformation)
        Try
            Utility.Deserialize(stream, Me.satzart)
            Utility.Deserialize(stream, Me.lgtype)
            Utility.Deserialize(stream, Me.x)
            Utility.Deserialize(stream, Me.vs)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' Sized from SizeOf; if a Byte2 counts 2 bytes and each Byte4 element 4, that is 2 + 2 +
        ' 2*4 + 2*4 = 20.
        Dim stream = New ArchiveStream(Me.SizeOf())
        Dim result() As Byte = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.satzart))
            stream.WriteBytes(Utility.Serialize(Me.lgtype))
            stream.WriteBytes(Utility.Serialize(Me.x))
            stream.WriteBytes(Utility.Serialize(Me.vs))
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function
#End Region
#Region "ISimpleCloneable"
    Public Function Clone() As UMTMKstirnfalz Implements ISimpleCloneable(Of UMTMKstirnfalz).Clone
        Dim result As New UMTMKstirnfalz
        result.satzart = Me.satzart.Clone
        result.lgtype = Me.lgtype.Clone
        Utility.Clone(Me.x, result.x)
        Utility.Clone(Me.vs, result.vs)
        Return result
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
             + Utility.SizeOf(Me.satzart) _
             + Utility.SizeOf(Me.lgtype) _
             + Utility.SizeOf(Me.x) _
             + Utility.SizeOf(Me.vs)
    End Function

#End Region

End Class
End Namespace
