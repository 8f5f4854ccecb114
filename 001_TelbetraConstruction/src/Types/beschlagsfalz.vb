' Holds two single-precision values, breite and hoehe, and converts them to and from a byte array
' through ITransformable. Serialize writes breite then hoehe into an ArchiveStream preallocated
' from SizeOf. Deserialize, which the byte-array constructor calls, reads them in the same order.
' Clone produces an independent copy because both fields are value types.
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class beschlagsfalz
    Implements ISimpleCloneable(Of beschlagsfalz), ITransformable

#Region " private fields "
    Private m_breite As Single
    Private m_hoehe As Single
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

    Public Property breite As Single
        Get
            Return m_breite
        End Get
        Set(value As Single)
            m_breite = value
        End Set
    End Property

    Public Property hoehe As Single
        Get
            Return m_hoehe
        End Get
        Set(value As Single)
            m_hoehe = value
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
            ' The read order breite then hoehe must match Serialize. Reversing only one side swaps
            ' width and height on every round trip.
            Utility.Deserialize(oStream, Me.breite)
            Utility.Deserialize(oStream, Me.hoehe)
        Finally
            ' The stream is flushed and closed even when a read throws, and the exception still
            ' propagates.
            oStream.Flush() : oStream.Close()
        End Try
    End Sub
#End Region

#Region " Clone "
    Public Function Clone() As beschlagsfalz Implements ISimpleCloneable(Of beschlagsfalz).Clone
        Return New beschlagsfalz With {.breite = Me.breite,
                                       .hoehe = Me.hoehe}
    End Function
#End Region

#Region " SizeOf "
    ''' <summary>
    ''' This is used by Serialize as the ArchiveStream's initial size, so it must cover the same two
    ''' fields that Serialize writes.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        '--- determine size of serialized stream
        Return 0 + Utility.SizeOf(Me.breite) _
                 + Utility.SizeOf(Me.hoehe)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf) : Dim aRetVal As Byte() = Nothing

        Try
            oStream.WriteBytes(Utility.Serialize(Me.breite))
            oStream.WriteBytes(Utility.Serialize(Me.hoehe))

            ' ToArray is called before the Finally closes the stream. If a write throws, Return is
            ' not reached.
            aRetVal = oStream.ToArray
        Finally
            oStream.Flush() : oStream.Close()
        End Try

        Return aRetVal
    End Function
#End Region
End Class
End Namespace
