' Wraps a single 63-wide FixedString, sPuffer, and converts it to and from a byte array through
' ITransformable. SizeOf sizes the ArchiveStream that Serialize fills, and Deserialize, which the
' byte-array constructor calls, reads that one field back.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
Public NotInheritable Class bermodusINT
    Implements ISimpleCloneable(Of bermodusINT), ITransformable

#Region " private fields "
    ''' <summary>
    ''' The width 63 set here is carried into every value later assigned through sPuffer.
    ''' </summary>
    Private m_sPuffer As New FixedString(63)
#End Region

#Region " public constructor(s) "
    ''' <summary>
    ''' creates a new instance from the given transformation
    ''' </summary>
    ''' <param name="transformation">the data to build this instance from</param>
    ''' <remarks></remarks>
    Public Sub New(transformation As Byte())
        '--- build new instance
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' creates a new empty instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        '--- just initialize
    End Sub
#End Region

    Public Property sPuffer As FixedString
        Get
            Return m_sPuffer
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The assigned value is rebuilt at the current field length. For example, assigning a
            ' FixedString of length 10 still leaves a field constructed with length 63, and the
            ' caller's instance is not stored.
            m_sPuffer = New FixedString(Me.m_sPuffer.Length, value)
        End Set
    End Property

#Region " ITransformable "
    Private Const s_Version As Integer = 1

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(transformation)

        Try
            ' This single read must match the single write in Serialize.
            Utility.Deserialize(oStream, Me.sPuffer)
        Finally
            oStream.Flush() : oStream.Close()
        End Try
    End Sub
#End Region

#Region " Clone "
    Public Function Clone() As bermodusINT Implements ISimpleCloneable(Of bermodusINT).Clone
        ' The FixedString is cloned, and the setter then rebuilds it at width 63 once more.
        Return New bermodusINT With {.sPuffer = Me.sPuffer.Clone}
    End Function
#End Region

#Region " SizeOf "
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        '--- determine size of serialized stream
        Return 0 + Utility.SizeOf(Me.sPuffer)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf) : Dim aRetVal As Byte() = Nothing

        Try
            oStream.WriteBytes(Utility.Serialize(Me.sPuffer))

            ' The array is taken before the Finally closes the stream. A failed write leaves
            ' through the exception, so the initial Nothing is not returned.
            aRetVal = oStream.ToArray
        Finally
            oStream.Flush() : oStream.Close()
        End Try

        Return aRetVal
    End Function
#End Region
End Class
End Namespace
