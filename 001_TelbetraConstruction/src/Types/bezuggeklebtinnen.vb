' Holds two short integers, geklebt and innen, and converts them to and from a byte array through
' ITransformable. Serialize writes geklebt then innen into an ArchiveStream preallocated from
' SizeOf. Deserialize, which the byte-array constructor calls, reads them back in the same order.
' No range is enforced on either value.
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class bezuggeklebtinnen
    Implements ISimpleCloneable(Of bezuggeklebtinnen), ITransformable

#Region " private fields "
    Private m_geklebt As Short
    Private m_innen As Short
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

    Public Property geklebt As Short
        Get
            Return m_geklebt
        End Get
        Set(value As Short)
            m_geklebt = value
        End Set
    End Property

    Public Property innen As Short
        Get
            Return m_innen
        End Get
        Set(value As Short)
            m_innen = value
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
            ' The read order geklebt then innen must match Serialize. Changing only one side would
            ' swap the two values after a round trip.
            Utility.Deserialize(oStream, Me.geklebt)
            Utility.Deserialize(oStream, Me.innen)
        Finally
            ' The stream is closed whether or not a read fails, and the exception then reaches the
            ' caller.
            oStream.Flush() : oStream.Close()
        End Try
    End Sub
#End Region

#Region " Clone "
    Public Function Clone() As bezuggeklebtinnen Implements ISimpleCloneable(Of bezuggeklebtinnen).Clone
        ' Both fields are Short values, so the copy shares no state with the original.
        Return New bezuggeklebtinnen With {.geklebt = Me.geklebt,
                                           .innen = Me.innen}
    End Function
#End Region

#Region " SizeOf "
    ''' <summary>
    ''' Serialize passes this to ArchiveStream as the initial size, so it must account for the same
    ''' fields Serialize writes.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        '--- determine size of serialized stream
        Return 0 + Utility.SizeOf(Me.geklebt) _
                 + Utility.SizeOf(Me.innen)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf) : Dim aRetVal As Byte() = Nothing

        Try
            oStream.WriteBytes(Utility.Serialize(Me.geklebt))
            oStream.WriteBytes(Utility.Serialize(Me.innen))

            ' The result is read from the stream before Close runs in the Finally. A failing write
            ' exits through the exception, skipping Return.
            aRetVal = oStream.ToArray
        Finally
            oStream.Flush() : oStream.Close()
        End Try

        Return aRetVal
    End Function
#End Region
End Class
End Namespace
