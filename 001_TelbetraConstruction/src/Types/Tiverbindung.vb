' Holds a Char, a Short and three fixed three-element arrays, one of Short and two of Single. It
' converts them to and from bytes through ArchiveStream and the Utility helpers. Serialize sizes
' its stream with SizeOf and writes kz, ptr, tnr, x and y in that order. Deserialize, also run by
' the byte-array constructor, reads them in that order. Clone copies array elements into the new
' instance's own arrays, so the copy shares no array with the original.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class Tiverbindung
    Implements ISimpleCloneable(Of Tiverbindung)
    Implements ITransformable

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        ' The field initializers have already created the three arrays. These calls pass each
        ' array with a zero of its element type; CShort and CSng match the types under Option
        ' Strict On.
        Utility.Initialize(Me.tnr, CShort(0))
        Utility.Initialize(Me.x, CSng(0))
        Utility.Initialize(Me.y, CSng(0))
    End Sub

    ''' <summary>
    ''' Skips the Utility.Initialize calls. The field initializers still create the three arrays
    ''' before Deserialize runs.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Me.Deserialize(transformation)
    End Sub

#End Region

#Region " Public Properties "

    Public Property kz As Char

    Public Property ptr As Short

    ''' <summary>
    ''' Length 3, because New Short(2) {} has indexes 0 to 2. The setter copies in only a
    ''' three-element array, so the getter always returns this one array.
    ''' </summary>
    Private m_tnr As Short() = New Short(2) {}
    Public Property tnr As Short()
        Get
            Return Me.m_tnr
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_tnr.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_tnr, 0, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Same rule as tnr: length 3, and only a three-element array is accepted and copied. The same
    ''' holds for y.
    ''' </summary>
    Private m_x As Single() = New Single(2) {}
    Public Property x As Single()
        Get
            Return Me.m_x
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_x.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_x, 0, value.Length)
        End Set
    End Property

    Private m_y As Single() = New Single(2) {}
    Public Property y As Single()
        Get
            Return Me.m_y
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_y.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_y, 0, value.Length)
        End Set
    End Property

#End Region

#Region " ITransformable "

    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' The arrays are read through their properties. If the helper assigns a new array back, the
    ''' setter copies it in and throws unless its length is 3. Finally closes the stream even on
    ''' failure, without restoring fields already set.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim archiveStream As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(archiveStream, Me.kz)
            Utility.Deserialize(archiveStream, Me.ptr)
            Utility.Deserialize(archiveStream, Me.tnr)
            Utility.Deserialize(archiveStream, Me.x)
            Utility.Deserialize(archiveStream, Me.y)
        Finally
            archiveStream.Flush()
            archiveStream.Close()
        End Try
    End Sub

#End Region

#Region " ISimpleCloneable "

    Public Function Clone() As Tiverbindung Implements ISimpleCloneable(Of Tiverbindung).Clone
        Dim result As New Tiverbindung
        result.kz = Me.kz
        result.ptr = Me.ptr
        ' Copies into the arrays the new instance already has, rather than sharing references.
        Array.Copy(Me.tnr, result.tnr, Me.tnr.Length)
        Array.Copy(Me.x, result.x, Me.x.Length)
        Array.Copy(Me.y, result.y, Me.y.Length)
        Return result
    End Function

    ''' <summary>
    ''' Includes one term per array, in step with the writes in Serialize, since this total is the
    ''' stream capacity Serialize uses.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
        + Utility.SizeOf(Me.kz) _
        + Utility.SizeOf(Me.ptr) _
        + Utility.SizeOf(Me.tnr) _
        + Utility.SizeOf(Me.x) _
        + Utility.SizeOf(Me.y)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim archiveStream As New ArchiveStream(Me.SizeOf)
        Dim resultData As Byte() = Nothing
        Try
            ' The write order here must match the read order in Deserialize, or values land in the
            ' wrong fields.
            archiveStream.WriteBytes(Utility.Serialize(Me.kz))
            archiveStream.WriteBytes(Utility.Serialize(Me.ptr))
            archiveStream.WriteBytes(Utility.Serialize(Me.tnr))
            archiveStream.WriteBytes(Utility.Serialize(Me.x))
            archiveStream.WriteBytes(Utility.Serialize(Me.y))
            ' Taken inside Try before Finally closes the stream; a failed write leaves before
            ' Return.
            resultData = archiveStream.ToArray
        Finally
            archiveStream.Flush()
            archiveStream.Close()
        End Try
        Return resultData
    End Function

#End Region

End Class
End Namespace
