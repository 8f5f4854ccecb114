' Keeps one fixed-layout record and converts it to and from bytes through ArchiveStream and the
' Utility helpers. The record has two Byte2 header fields, two Byte1 values bogen and yBogenTyp,
' two three-slot Byte4 arrays x and vs, and four single Byte4 values. Serialize, Deserialize,
' SizeOf and Clone share one field order that alone defines the byte layout, with the Byte1 fields
' placed between the header and the arrays. Any field change must therefore reach all four.
Imports Telbetra.Framework.IO
Imports System.IO

Namespace Types
Public NotInheritable Class UMTMKstirnlicht
    Implements ITransformable, ISimpleCloneable(Of UMTMKstirnlicht)

#Region "Satzart-Felder"
    Private m_satzart As New Byte2
    ''' <summary>
    ''' Rejects Nothing and keeps the given object itself rather than a copy; lgtype and the single
    ''' Byte4 fields follow the same rule.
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
    ''' The bogen and yBogenTyp setters perform no Nothing check, unlike the others here, and store
    ''' whatever they are given.
    ''' </summary>
    Private m_bogen As New Byte1
    Public Property bogen() As Byte1
        Get
            Return m_bogen
        End Get
        Set(ByVal value As Byte1)
            m_bogen = value
        End Set
    End Property
    Private m_yBogenTyp As New Byte1
    Public Property yBogenTyp() As Byte1
        Get
            Return m_yBogenTyp
        End Get
        Set(ByVal value As Byte1)
            m_yBogenTyp = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound 2 gives three slots here, not two as in the stirnfalz, stirnfertig and
    ''' stirnkorrlicht records. The setter throws ArgumentOutOfRangeException for, say, a
    ''' two-element array, and otherwise copies element references into the existing array.
    ''' </summary>
    Private m_x(2) As Byte4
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
    Private m_vs(2) As Byte4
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
    ''' eRadius, schlitz, zapfen and zakurz are single values that their setters replace whole, so
    ''' unlike x and vs they need no Utility.Initialize call.
    ''' </summary>
    Private m_eRadius As New Byte4
    Public Property eRadius() As Byte4
        Get
            Return m_eRadius
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_eRadius = value
        End Set
    End Property
    'Radien 
    Private m_schlitz As New Byte4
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
    ''' Only x and vs are passed to Utility.Initialize; every scalar field already holds a new
    ''' object from its initializer.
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
    ''' The two Byte1 fields are read right after the header and before the arrays, matching
    ''' Serialize. Finally flushes and closes the stream even when a read throws.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream = New ArchiveStream(transformation)
        Try
            Utility.Deserialize(stream, Me.satzart)
            Utility.Deserialize(stream, Me.lgtype)
            Utility.Deserialize(stream, Me.bogen)
            Utility.Deserialize(stream, Me.yBogenTyp)
            Utility.Deserialize(stream, Me.x)
            Utility.Deserialize(stream, Me.vs)
            Utility.Deserialize(stream, Me.eRadius)
            Utility.Deserialize(stream, Me.schlitz)
            Utility.Deserialize(stream, Me.zapfen)
            Utility.Deserialize(stream, Me.zakurz)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' Sized from SizeOf; if a Byte1 counts 1 byte, a Byte2 2 and a Byte4 4, that is 2 + 2 + 1
        ' + 1 + 3*4 + 3*4 + 4*4 = 46.
        Dim stream = New ArchiveStream(Me.SizeOf())
        Dim result() As Byte = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.satzart))
            stream.WriteBytes(Utility.Serialize(Me.lgtype))
            stream.WriteBytes(Utility.Serialize(Me.bogen))
            stream.WriteBytes(Utility.Serialize(Me.yBogenTyp))
            stream.WriteBytes(Utility.Serialize(Me.x))
            stream.WriteBytes(Utility.Serialize(Me.vs))
            stream.WriteBytes(Utility.Serialize(Me.eRadius))
            stream.WriteBytes(Utility.Serialize(Me.schlitz))
            stream.WriteBytes(Utility.Serialize(Me.zapfen))
            stream.WriteBytes(Utility.Serialize(Me.zakurz))
            ' ToArray is taken before Finally closes the stream. A failing write propagates, so
            ' the Return is not reached with result still Nothing.
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function
#End Region
#Region "ISimpleCloneable"
    Public Function Clone() As UMTMKstirnlicht Implements ISimpleCloneable(Of UMTMKstirnlicht).Clone
        ' The default constructor supplies the result's own x and vs arrays as targets for
        ' Utility.Clone.
        Dim result As New UMTMKstirnlicht
        result.satzart = Me.satzart.Clone
        result.lgtype = Me.lgtype.Clone
        ' bogen and yBogenTyp are assigned as they are, without Clone, unlike every other field
        ' here.
        result.bogen = Me.bogen
        result.yBogenTyp = Me.yBogenTyp
        Utility.Clone(Me.x, result.x)
        Utility.Clone(Me.vs, result.vs)
        result.eRadius = Me.eRadius.Clone
        result.schlitz = Me.schlitz.Clone
        result.zapfen = Me.zapfen.Clone
        result.zakurz = Me.zakurz.Clone

        Return result
    End Function

    ''' <summary>
    ''' Includes both Byte1 fields, so the sum covers every field that Serialize writes.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
             + Utility.SizeOf(Me.satzart) _
             + Utility.SizeOf(Me.lgtype) _
             + Utility.SizeOf(Me.bogen) _
             + Utility.SizeOf(Me.yBogenTyp) _
             + Utility.SizeOf(Me.x) _
             + Utility.SizeOf(Me.vs) _
             + Utility.SizeOf(Me.eRadius) _
             + Utility.SizeOf(Me.schlitz) _
             + Utility.SizeOf(Me.zapfen) _
             + Utility.SizeOf(Me.zakurz)
    End Function

#End Region

End Class
End Namespace
