' Holds a pair of short integers, iVon and iBis, and converts them to and from a byte array
' through ITransformable. Serialize preallocates an ArchiveStream from SizeOf and writes iVon,
' then iBis. Deserialize, which the byte-array constructor also uses, reads them back in that
' order. No relation between the two values is checked, so iVon may exceed iBis.
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class BereichMaxBreite
    Implements ISimpleCloneable(Of BereichMaxBreite), ITransformable

#Region " private fields "
    Private m_iVon As Short
    Private m_iBis As Short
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

    Public Property iVon As Short
        Get
            Return m_iVon
        End Get
        Set(value As Short)
            m_iVon = value
        End Set
    End Property

    Public Property iBis As Short
        Get
            Return m_iBis
        End Get
        Set(value As Short)
            m_iBis = value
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
            ' The order iVon then iBis must match Serialize. Reversing only one side would swap
            ' the two values on every round trip.
            Utility.Deserialize(oStream, Me.iVon)
            Utility.Deserialize(oStream, Me.iBis)
        Finally
            ' The stream is closed even if a read throws, and the exception then propagates to the
            ' caller.
            oStream.Flush() : oStream.Close()
        End Try
    End Sub
#End Region

#Region " Clone "
    Public Function Clone() As BereichMaxBreite Implements ISimpleCloneable(Of BereichMaxBreite).Clone
        Return New BereichMaxBreite With {.iVon = Me.iVon,
                                          .iBis = Me.iBis}
    End Function
#End Region

#Region " SizeOf "
    ''' <summary>
    ''' Serialize uses this as its initial ArchiveStream size, so any field written there needs a
    ''' matching term here.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        '--- determine size of serialized stream
        Return 0 + Utility.SizeOf(Me.iVon) _
                 + Utility.SizeOf(Me.iBis)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf) : Dim aRetVal As Byte() = Nothing

        Try
            oStream.WriteBytes(Utility.Serialize(Me.iVon))
            oStream.WriteBytes(Utility.Serialize(Me.iBis))

            ' The array is taken before the Finally block closes the stream. If a write fails, the
            ' exception leaves the method before Return.
            aRetVal = oStream.ToArray
        Finally
            oStream.Flush() : oStream.Close()
        End Try

        Return aRetVal
    End Function
#End Region
End Class
End Namespace
