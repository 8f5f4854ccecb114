' Keeps one fixed-layout record and converts it to and from bytes through ArchiveStream and the
' Utility helpers. The record has two Byte2 header fields, two two-slot Byte4 arrays x and vs, and
' three single Byte4 values: schlitz, zapfen and zakurz. Serialize, Deserialize, SizeOf and Clone
' share one field order that alone defines the byte layout, so a change to the fields must reach
' all four.
Imports Telbetra.Framework.IO
Imports System.IO

Namespace Types
Public NotInheritable Class UMTMKstirnkorrlicht
    Implements ITransformable, ISimpleCloneable(Of UMTMKstirnkorrlicht)

#Region "Satzart-Felder"
    Private m_satzart As New Byte2
    ''' <summary>
    ''' Rejects Nothing and stores the given object itself, so the caller and this record share it;
    ''' lgtype, schlitz, zapfen and zakurz follow the same rule.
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
    ''' Two slots, upper bound 1. The setter refuses arrays of any other length and copies element
    ''' references into the existing array, so the array stays owned by this record.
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

    'Radien 
    Private m_schlitz As New Byte4
    ''' <summary>
    ''' Unlike x and vs, these three are single values that their setters replace whole. They need
    ''' no Utility.Initialize call, and Clone copies them with Byte4.Clone.
    ''' </summary>
    Public Property schlitz() As Byte4
        Get
            Return m_schlitz
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_schlitz = value
        End Set
    End Property

    Private m_zapfen As New Byte4
    Public Property zapfen() As Byte4
        Get
            Return m_zapfen
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_zapfen = value
        End Set
    End Property
    Private m_zakurz As New Byte4
    Public Property zakurz() As Byte4
        Get
            Return m_zakurz
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_zakurz = value
        End Set
    End Property

    ''' <summary>
    ''' Only the arrays go through Utility.Initialize; the scalar fields already hold new objects
    ''' from their initializers.
    ''' </summary>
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
    ''' Fields are read in exactly the order Serialize writes them. The Finally block flushes and
    ''' closes the stream even if a read throws.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream = New ArchiveStream(transformation)
        Try
            Utility.Deserialize(stream, Me.satzart)
            Utility.Deserialize(stream, Me.lgtype)
            Utility.Deserialize(stream, Me.x)
            Utility.Deserialize(stream, Me.vs)
            Utility.Deserialize(stream, Me.schlitz)
            Utility.Deserialize(stream, Me.zapfen)
            Utility.Deserialize(stream, Me.zakurz)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' Sized from SizeOf; if a Byte2 counts 2 bytes and a Byte4 4, that is 2 + 2 + 2*4 + 2*4 +
        ' 3*4 = 32.
        Dim stream = New ArchiveStream(Me.SizeOf())
        Dim result() As Byte = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.satzart))
            stream.WriteBytes(Utility.Serialize(Me.lgtype))
            stream.WriteBytes(Utility.Serialize(Me.x))
            stream.WriteBytes(Utility.Serialize(Me.vs))
            stream.WriteBytes(Utility.Serialize(Me.schlitz))
            stream.WriteBytes(Utility.Serialize(Me.zapfen))
            stream.WriteBytes(Utility.Serialize(Me.zakurz))
            ' ToArray is taken before Finally closes the stream. A failing write propagates its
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
    Public Function Clone() As UMTMKstirnkorrlicht Implements ISimpleCloneable(Of UMTMKstirnkorrlicht).Clone
        ' Created with the default constructor so its arrays exist before Utility.Clone uses them
        ' as targets.
        Dim result As New UMTMKstirnkorrlicht
        result.satzart = Me.satzart.Clone
        result.lgtype = Me.lgtype.Clone
        Utility.Clone(Me.x, result.x)
        Utility.Clone(Me.vs, result.vs)
        result.schlitz = Me.schlitz.Clone
        result.zapfen = Me.zapfen.Clone
        result.zakurz = Me.zakurz.Clone

        Return result
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
             + Utility.SizeOf(Me.satzart) _
             + Utility.SizeOf(Me.lgtype) _
             + Utility.SizeOf(Me.x) _
             + Utility.SizeOf(Me.vs) _
             + Utility.SizeOf(Me.schlitz) _
             + Utility.SizeOf(Me.zapfen) _
             + Utility.SizeOf(Me.zakurz)
    End Function

#End Region

End Class

End Namespace
