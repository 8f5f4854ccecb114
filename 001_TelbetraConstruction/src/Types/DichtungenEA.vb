' Holds nine small value fields (a flag, three Short values and five Byte values) and converts
' them to and from a byte array. Serialize presizes an ArchiveStream from SizeOf and writes the
' fields in declaration order. Deserialize, also called by the byte-array constructor, reads them
' back in that order. Every field is a value type, so Clone is a plain field-by-field copy.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class DichtungenEA
        Implements ISimpleCloneable(Of DichtungenEA)
        Implements ITransformable

        ''' <summary>
        ''' Reported only through Version. Serialize puts no version value into the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Expects bytes in the exact layout Serialize writes, with bLose first and yLieferForm
        ''' last.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub


        Public Property bLose As Boolean

        Public Property iFeldNr As Short

        Public Property iStdPtr As Short

        Public Property iAusfNr As Short

        Public Property yNr As Byte

        Public Property yLage As Byte

        Public Property yLageLR As Byte

        Public Property yWas As Byte

        Public Property yLieferForm As Byte

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' This order is the serialized layout and must match Serialize and SizeOf member for
        ''' member. Finally closes the stream even if a read fails, and the fields read before the
        ''' failure stay set.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim strm As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(strm, bLose)
                Utility.Deserialize(strm, iFeldNr)
                Utility.Deserialize(strm, iStdPtr)
                Utility.Deserialize(strm, iAusfNr)
                Utility.Deserialize(strm, yNr)
                Utility.Deserialize(strm, yLage)
                Utility.Deserialize(strm, yLageLR)
                Utility.Deserialize(strm, yWas)
                Utility.Deserialize(strm, yLieferForm)
            Finally
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        Public Function Clone() As DichtungenEA Implements ISimpleCloneable(Of DichtungenEA).Clone
            Return New DichtungenEA() With {
                .bLose = bLose,
                .iFeldNr = iFeldNr,
                .iStdPtr = iStdPtr,
                .iAusfNr = iAusfNr,
                .yNr = yNr,
                .yLage = yLage,
                .yLageLR = yLageLR,
                .yWas = yWas,
                .yLieferForm = yLieferForm
            }
        End Function

        ''' <summary>
        ''' Must list the same fields as Serialize, because its result sets the initial size of the
        ''' stream there.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                   Utility.SizeOf(bLose) +
                   Utility.SizeOf(iFeldNr) +
                   Utility.SizeOf(iStdPtr) +
                   Utility.SizeOf(iAusfNr) +
                   Utility.SizeOf(yNr) +
                   Utility.SizeOf(yLage) +
                   Utility.SizeOf(yLageLR) +
                   Utility.SizeOf(yWas) +
                   Utility.SizeOf(yLieferForm)
        End Function

        ''' <summary>
        ''' Writes each field's bytes in layout order and returns the stream's contents. On an
        ''' exception the stream is still closed in Finally and the exception propagates past
        ''' Return.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim strm As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                strm.WriteBytes(Utility.Serialize(bLose))
                strm.WriteBytes(Utility.Serialize(iFeldNr))
                strm.WriteBytes(Utility.Serialize(iStdPtr))
                strm.WriteBytes(Utility.Serialize(iAusfNr))
                strm.WriteBytes(Utility.Serialize(yNr))
                strm.WriteBytes(Utility.Serialize(yLage))
                strm.WriteBytes(Utility.Serialize(yLageLR))
                strm.WriteBytes(Utility.Serialize(yWas))
                strm.WriteBytes(Utility.Serialize(yLieferForm))
                result = strm.ToArray()
            Finally
                strm.Flush()
                strm.Close()
            End Try
            Return result
        End Function

    End Class

End Namespace
