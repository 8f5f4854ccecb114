' Keeps one fixed-layout record and converts it to and from bytes through ArchiveStream and the
' Utility helpers. The record has two Byte2 header fields, two three-slot Byte4 arrays eX and eVs,
' and single values eRadius, eMpx, eMpy, iSchicht and lLSPnr. Serialize, Deserialize, SizeOf and
' Clone share one field order that alone defines the byte layout, with the Byte2 field iSchicht
' placed between Byte4 values. Any field change must therefore reach all four.
Imports Telbetra.Framework.IO
Imports System.IO

Namespace Types
Public NotInheritable Class UMTMKzusatz2punkte
    Implements ITransformable, ISimpleCloneable(Of UMTMKzusatz2punkte)

#Region "Satzart-Felder"
    Private m_iSatzart As New Byte2
    ''' <summary>
    ''' Rejects Nothing and stores the given object itself rather than a copy; each other scalar
    ''' setter here follows the same rule.
    ''' </summary>
    Public Property iSatzart() As Byte2
        Get
            Return m_iSatzart
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_iSatzart = value
        End Set
    End Property

    Private m_iLgType As New Byte2
    Public Property iLgType() As Byte2
        Get
            Return m_iLgType
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_iLgType = value
        End Set
    End Property
#End Region

    '2 Punkte und ein Radius							12 Byte
    Private m_eX(2) As Byte4
    ''' <summary>
    ''' Upper bound 2 gives three slots. The setter throws ArgumentOutOfRangeException for any other
    ''' length, for example a two-element array, and otherwise copies element references into the
    ''' existing array, so the getter always returns the same live array.
    ''' </summary>
    Public Property eX() As Byte4()
        Get
            Return m_eX
        End Get
        Set(ByVal value As Byte4())
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            If (m_eX.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eX, value.Length)
        End Set
    End Property

    Private m_eVs(2) As Byte4
    Public Property eVs() As Byte4()
        Get
            Return m_eVs
        End Get
        Set(ByVal value As Byte4())
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            If (m_eVs.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eVs, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' eRadius, eMpx and eMpy are single values that their setters replace whole, so they need no
    ''' Utility.Initialize call.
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

    Private m_eMpx As New Byte4
    Public Property eMpx() As Byte4
        Get
            Return m_eMpx
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_eMpx = value
        End Set
    End Property
    Private m_eMpy As New Byte4
    Public Property eMpy() As Byte4
        Get
            Return m_eMpy
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_eMpy = value
        End Set
    End Property

    ''' <summary>
    ''' iSchicht is a Byte2 among Byte4 values, so its place in the field order fixes where its
    ''' bytes fall, between those of eMpy and lLSPnr.
    ''' </summary>
    Private m_iSchicht As New Byte2
    Public Property iSchicht() As Byte2
        Get
            Return m_iSchicht
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_iSchicht = value
        End Set
    End Property

    Private m_lLSPnr As New Byte4
    Public Property lLSPnr() As Byte4
        Get
            Return m_lLSPnr
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
            m_lLSPnr = value
        End Set
    End Property

    ''' <summary>
    ''' Only eX and eVs go through Utility.Initialize; the scalar fields already hold new objects
    ''' from their initializers.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(Me.eX)
        Utility.Initialize(Me.eVs)
    End Sub
    ''' <summary>
    ''' New() initializes the arrays first; all values come from Deserialize.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Me.New()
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
    ''' Reads in the order Serialize writes. Finally flushes and closes the stream even when a read
    ''' throws, and the exception still reaches the caller.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream = New ArchiveStream(transformation)
        Try
            Utility.Deserialize(stream, Me.iSatzart)
            Utility.Deserialize(stream, Me.iLgType)
            Utility.Deserialize(stream, Me.eX)
            Utility.Deserialize(stream, Me.eVs)
            Utility.Deserialize(stream, Me.eRadius)
            Utility.Deserialize(stream, Me.eMpx)
            Utility.Deserialize(stream, Me.eMpy)
            Utility.Deserialize(stream, Me.iSchicht)
            Utility.Deserialize(stream, Me.lLSPnr)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' Sized from SizeOf; if a Byte2 counts 2 bytes and a Byte4 4, that is 2 + 2 + 3*4 + 3*4 +
        ' 4 + 4 + 4 + 2 + 4 = 46.
        Dim stream = New ArchiveStream(Me.SizeOf())
        Dim result() As Byte = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.iSatzart))
            stream.WriteBytes(Utility.Serialize(Me.iLgType))
            stream.WriteBytes(Utility.Serialize(Me.eX))
            stream.WriteBytes(Utility.Serialize(Me.eVs))
            stream.WriteBytes(Utility.Serialize(Me.eRadius))
            stream.WriteBytes(Utility.Serialize(Me.eMpx))
            stream.WriteBytes(Utility.Serialize(Me.eMpy))
            stream.WriteBytes(Utility.Serialize(Me.iSchicht))
            stream.WriteBytes(Utility.Serialize(Me.lLSPnr))
            ' ToArray runs before Finally closes the stream. A failing write propagates instead of
            ' reaching the Return with result still Nothing.
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function
#End Region
#Region "ISimpleCloneable"
    Public Function Clone() As UMTMKzusatz2punkte Implements ISimpleCloneable(Of UMTMKzusatz2punkte).Clone
        ' The default constructor gives the result its own eX and eVs arrays as targets for
        ' Utility.Clone, so the copy shares no array object with this record. Every scalar field
        ' is copied with its own Clone.
        Dim result As New UMTMKzusatz2punkte
        result.iSatzart = Me.iSatzart.Clone
        result.iLgType = Me.iLgType.Clone
        Utility.Clone(Me.eX, result.eX)
        Utility.Clone(Me.eVs, result.eVs)
        result.eRadius = Me.eRadius.Clone
        result.eMpx = Me.eMpx.Clone
        result.eMpy = Me.eMpy.Clone
        result.iSchicht = Me.iSchicht.Clone
        result.lLSPnr = Me.lLSPnr.Clone

        Return result
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
             + Utility.SizeOf(Me.iSatzart) _
             + Utility.SizeOf(Me.iLgType) _
             + Utility.SizeOf(Me.eX) _
             + Utility.SizeOf(Me.eVs) _
             + Utility.SizeOf(Me.eRadius) _
             + Utility.SizeOf(Me.eMpx) _
             + Utility.SizeOf(Me.eMpy) _
             + Utility.SizeOf(Me.iSchicht) _
             + Utility.SizeOf(Me.lLSPnr)
    End Function

#End Region

End Class

End Namespace
