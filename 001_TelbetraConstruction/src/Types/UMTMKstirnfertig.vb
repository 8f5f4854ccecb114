' Keeps one fixed-layout record and converts it to and from bytes through ArchiveStream and the
' Utility helpers. The record has two Byte2 header fields and five two-slot Byte4 arrays: x, vs,
' anlhom, anlfem and awinkel. Serialize, Deserialize, SizeOf and Clone list the fields in one
' shared order that alone defines the byte layout, so a field added or moved must be changed in
' all four. The array fields stay with the instance for its whole life, since setters copy
' elements into them and never replace them.
Imports Telbetra.Framework.IO
Imports System.IO

Namespace Types
Public NotInheritable Class UMTMKstirnfertig
    Implements ITransformable, ISimpleCloneable(Of UMTMKstirnfertig)

#Region "Satzart-Felder"
    ''' <summary>
    ''' Rejects Nothing and keeps the caller's object itself rather than a copy; lgtype follows the
    ''' same rule.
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
    ''' Upper bound 1 means two slots. The setter throws ArgumentOutOfRangeException unless the
    ''' incoming array also has two, then copies its element references across.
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
    ''' <summary>
    ''' anlhom, anlfem and awinkel follow the x pattern: their length is fixed at two, and the
    ''' getters hand out the live arrays, which callers may change in place.
    ''' </summary>
    Private m_anlhom(1) As Byte4
    Public Property anlhom() As Byte4()
        Get
            Return m_anlhom
        End Get
        Set(ByVal value As Byte4())
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            If (m_anlhom.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
            Array.Copy(value, m_anlhom, value.Length)
        End Set
    End Property

    Private m_anlfem(1) As Byte4
    Public Property anlfem() As Byte4()
        Get
            Return m_anlfem
        End Get
        Set(ByVal value As Byte4())
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            If (m_anlfem.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
            Array.Copy(value, m_anlfem, value.Length)
        End Set
    End Property

    Private m_awinkel(1) As Byte4
    Public Property awinkel() As Byte4()
        Get
            Return m_awinkel
        End Get
        Set(ByVal value As Byte4())
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            If (m_awinkel.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
            Array.Copy(value, m_awinkel, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Only the arrays are passed to Utility.Initialize. satzart and lgtype already hold new Byte2
    ''' objects from their field initializers, which run before this body.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(Me.x)
        Utility.Initialize(Me.vs)
        Utility.Initialize(Me.anlhom)
        Utility.Initialize(Me.anlfem)
        Utility.Initialize(Me.awinkel)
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
    ''' The read order must mirror Serialize. Finally flushes and closes the stream whether or not a
    ''' read throws.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream = New ArchiveStream(transformation)
        Try
            Utility.Deserialize(stream, Me.satzart)
            Utility.Deserialize(stream, Me.lgtype)
            Utility.Deserialize(stream, Me.x)
            Utility.Deserialize(stream, Me.vs)
            Utility.Deserialize(stream, Me.anlhom)
            Utility.Deserialize(stream, Me.anlfem)
            Utility.Deserialize(stream, Me.awinkel)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' Sized from SizeOf; if a Byte2 counts 2 bytes and each Byte4 element 4, that is 2 + 2 + 5
        ' * 2 * 4 = 44.
        Dim stream = New ArchiveStream(Me.SizeOf())
        Dim result() As Byte = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.satzart))
            stream.WriteBytes(Utility.Serialize(Me.lgtype))
            stream.WriteBytes(Utility.Serialize(Me.x))
            stream.WriteBytes(Utility.Serialize(Me.vs))
            stream.WriteBytes(Utility.Serialize(Me.anlhom))
            stream.WriteBytes(Utility.Serialize(Me.anlfem))
            stream.WriteBytes(Utility.Serialize(Me.awinkel))
            ' ToArray runs before Finally closes the stream. If any write throws, the exception
            ' propagates and the Return is never reached with result still Nothing.
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function
#End Region
#Region "ISimpleCloneable"
    Public Function Clone() As UMTMKstirnfertig Implements ISimpleCloneable(Of UMTMKstirnfertig).Clone
        ' The default constructor gives the result its own arrays, which Utility.Clone then
        ' receives as targets, so the copy shares no array object with this record.
        Dim result As New UMTMKstirnfertig
        result.satzart = Me.satzart.Clone
        result.lgtype = Me.lgtype.Clone
        Utility.Clone(Me.x, result.x)
        Utility.Clone(Me.vs, result.vs)
        Utility.Clone(Me.anlhom, result.anlhom)
        Utility.Clone(Me.anlfem, result.anlfem)
        Utility.Clone(Me.awinkel, result.awinkel)
        Return result
    End Function

    ''' <summary>
    ''' Must list the same fields Serialize writes, since its total is what Serialize passes to the
    ''' stream.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
             + Utility.SizeOf(Me.satzart) _
             + Utility.SizeOf(Me.lgtype) _
             + Utility.SizeOf(Me.x) _
             + Utility.SizeOf(Me.vs) _
             + Utility.SizeOf(Me.anlhom) _
             + Utility.SizeOf(Me.anlfem) _
             + Utility.SizeOf(Me.awinkel)
    End Function

#End Region

End Class
End Namespace
