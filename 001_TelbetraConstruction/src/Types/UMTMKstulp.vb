' Keeps one fixed-layout record and converts it to and from bytes through ArchiveStream and the
' Utility helpers. The record has two Byte2 header fields and three single Byte4 values: x, vs and
' winkel. Serialize, Deserialize, SizeOf and Clone share one field order that alone defines the
' byte layout, so a field added or moved must be changed in all four.
Imports Telbetra.Framework.IO
Imports System.IO

Namespace Types
Public NotInheritable Class UMTMKstulp
    Implements ITransformable, ISimpleCloneable(Of UMTMKstulp)

#Region "Satzart-Felder"
    Private m_satzart As New Byte2
    ''' <summary>
    ''' Rejects Nothing and stores the given object itself, so the caller and this record share it;
    ''' every other setter here follows the same rule.
    ''' </summary>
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
    ''' Here x and vs are single Byte4 values, not arrays as in the other records. A setter
    ''' therefore replaces the whole object, and Clone copies them with Byte4.Clone.
    ''' </summary>
    Private m_x As New Byte4
    Public Property x() As Byte4
        Get
            Return m_x
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_x = value
        End Set
    End Property
    Private m_vs As New Byte4
    Public Property vs() As Byte4
        Get
            Return m_vs
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_vs = value
        End Set
    End Property


    Private m_winkel As New Byte4
    Public Property winkel() As Byte4
        Get
            Return m_winkel
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_winkel = value
        End Set
    End Property

    ''' <summary>
    ''' Left empty because every field already receives a new object from its initializer and there
    ''' is no array to pass to Utility.Initialize.
    ''' </summary>
    Public Sub New()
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
    ''' Reads in the same order Serialize writes. Finally flushes and closes the stream even when a
    ''' read throws.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream = New ArchiveStream(transformation)
        Try
            Utility.Deserialize(stream, Me.satzart)
            Utility.Deserialize(stream, Me.lgtype)
            Utility.Deserialize(stream, Me.x)
            Utility.Deserialize(stream, Me.vs)
            Utility.Deserialize(stream, Me.winkel)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' Sized from SizeOf; if a Byte2 counts 2 bytes and a Byte4 4, that is 2 + 2 + 4 + 4 + 4 =
        ' 16.
        Dim stream = New ArchiveStream(Me.SizeOf())
        Dim result() As Byte = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.satzart))
            stream.WriteBytes(Utility.Serialize(Me.lgtype))
            stream.WriteBytes(Utility.Serialize(Me.x))
            stream.WriteBytes(Utility.Serialize(Me.vs))
            stream.WriteBytes(Utility.Serialize(Me.winkel))
            ' ToArray runs before Finally closes the stream. A failing write propagates its
            ' exception, so the Return is not reached with result still Nothing.
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function
#End Region
#Region "ISimpleCloneable"
    Public Function Clone() As UMTMKstulp Implements ISimpleCloneable(Of UMTMKstulp).Clone
        Dim result As New UMTMKstulp
        result.satzart = Me.satzart.Clone
        result.lgtype = Me.lgtype.Clone
        result.x = Me.x.Clone
        result.vs = Me.vs.Clone
        result.winkel = Me.winkel.Clone

        Return result
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
             + Utility.SizeOf(Me.satzart) _
             + Utility.SizeOf(Me.lgtype) _
             + Utility.SizeOf(Me.x) _
             + Utility.SizeOf(Me.vs) _
             + Utility.SizeOf(Me.winkel)
    End Function

#End Region

End Class

End Namespace
