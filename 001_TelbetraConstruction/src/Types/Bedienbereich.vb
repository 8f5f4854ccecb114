' Holds a pair of Short bounds for one operating area of a station and converts them to and from a
' byte array. Serialize sizes an ArchiveStream with SizeOf, writes iRollberVon and then
' iRollberBis, and returns the bytes. Deserialize reads both values back in that same order,
' either directly or through the byte-array constructor. Clone copies both values into a new
' instance.
Imports System.IO
Imports Telbetra.Framework.IO
Namespace Types

    ''' <summary>
    ''' Repräsentiert einen Bedienbereich einer Station
    ''' </summary>
    Public NotInheritable Class Bedienbereich
        Implements ISimpleCloneable(Of Bedienbereich)
        Implements ITransformable
        Private Const s_Version As Integer = 1

        Public Property iRollberVon As Short
        Public Property iRollberBis As Short

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Ladekonstruktor
        ''' </summary>
        ''' <param name="transformation">Ladedaten</param>
        Public Sub New(ByVal transformation As Byte())
            ' Fills both properties from bytes laid out the way Serialize writes them.
            Deserialize(transformation)
        End Sub


#Region "Version"
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "ITransformable"
        Public Sub Deserialize(
                ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' The read order must match Serialize; swapping these two lines would exchange the
                ' two bounds.
                Call Utility.Deserialize(stream, Me.iRollberVon)
                Call Utility.Deserialize(stream, Me.iRollberBis)
            Finally
                ' Runs in Finally, so the stream is closed even when a read throws.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As Bedienbereich Implements ISimpleCloneable(Of Bedienbereich).Clone
            Return New Bedienbereich() With
            {
                .iRollberVon = iRollberVon,
                .iRollberBis = iRollberBis
            }
        End Function

        ''' <summary>
        ''' Adds up the encoded size of each field; Serialize uses this sum as the stream's initial
        ''' size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Dim iSizeOf As Integer = 0

            iSizeOf += Utility.SizeOf(Me.iRollberVon)
            iSizeOf += Utility.SizeOf(Me.iRollberBis)

            Return iSizeOf

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf and the writes below should cover the same fields in step.
            Dim stream As New ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try

                stream.WriteBytes(Utility.Serialize(Me.iRollberVon))
                stream.WriteBytes(Utility.Serialize(Me.iRollberBis))

                result = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function
#End Region


    End Class


End Namespace
