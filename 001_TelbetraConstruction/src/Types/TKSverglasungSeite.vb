' Holds eight small value fields and converts them to and from a byte array through the
' ITransformable members, and also copies them with Clone. Serialize sizes an ArchiveStream with
' SizeOf, writes the fields one after another and returns the bytes. Deserialize, which the
' byte-array constructor also uses, reads the fields back in the same order. SizeOf, Serialize and
' Deserialize must list the same fields in the same order, so a new field has to be added to all
' three and to Clone.
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class TKSverglasungSeite
        Implements ISimpleCloneable(Of TKSverglasungSeite), ITransformable

        Private Const s_Version As Integer = 1

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Builds the object straight from bytes produced by Serialize, whereas the parameterless
        ''' constructor leaves every property at zero or False.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub


        Public Property iKennNr As Short
        Public Property iPtrHp As Short
        Public Property iIdxFalzKz As Short
        Public Property iAusfNr As Short
        Public Property iPtrDV As Short
        Public Property iPtrVgTab As Short
        Public Property bRedGlasEinstand As Boolean
        Public Property ySperreLose As Byte


        ''' <summary>
        ''' Returns the constant 1 for every instance, regardless of the field values.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' Fields are read in exactly the order Serialize writes them; swapping two reads
                ' would shift every later value onto the wrong property.
                stream.Deserialize(Me.iKennNr)
                stream.Deserialize(Me.iPtrHp)
                stream.Deserialize(Me.iIdxFalzKz)
                stream.Deserialize(Me.iAusfNr)
                stream.Deserialize(Me.iPtrDV)
                stream.Deserialize(Me.iPtrVgTab)
                stream.Deserialize(Me.bRedGlasEinstand)
                stream.Deserialize(Me.ySperreLose)
            Finally
                ' Flush and Close run in Finally, so the stream is closed even when one of the
                ' reads throws.
                stream.Flush()
                stream.Close()
            End Try
        End Sub


        Public Function Clone() As TKSverglasungSeite Implements ISimpleCloneable(Of TKSverglasungSeite).Clone
            Dim rReturn As New TKSverglasungSeite()
            rReturn.iKennNr = Me.iKennNr
            rReturn.iPtrHp = Me.iPtrHp
            rReturn.iIdxFalzKz = Me.iIdxFalzKz
            rReturn.iAusfNr = Me.iAusfNr
            rReturn.iPtrDV = Me.iPtrDV
            rReturn.iPtrVgTab = Me.iPtrVgTab
            rReturn.bRedGlasEinstand = Me.bRedGlasEinstand
            rReturn.ySperreLose = Me.ySperreLose

            Return rReturn
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim length As Integer = 0
            length += Utility.SizeOf(Me.iKennNr)
            length += Utility.SizeOf(Me.iPtrHp)
            length += Utility.SizeOf(Me.iIdxFalzKz)
            length += Utility.SizeOf(Me.iAusfNr)
            length += Utility.SizeOf(Me.iPtrDV)
            length += Utility.SizeOf(Me.iPtrVgTab)
            length += Utility.SizeOf(Me.bRedGlasEinstand)
            length += Utility.SizeOf(Me.ySperreLose)
            Return length
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the total from SizeOf, so the writes below fill exactly
            ' that many bytes as long as SizeOf and Serialize list the same fields.
            Dim stream As New ArchiveStream(Me.SizeOf())
            Dim res As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iKennNr))
                stream.WriteBytes(Utility.Serialize(iPtrHp))
                stream.WriteBytes(Utility.Serialize(iIdxFalzKz))
                stream.WriteBytes(Utility.Serialize(iAusfNr))
                stream.WriteBytes(Utility.Serialize(iPtrDV))
                stream.WriteBytes(Utility.Serialize(iPtrVgTab))
                stream.WriteBytes(Utility.Serialize(bRedGlasEinstand))
                stream.WriteBytes(Utility.Serialize(ySperreLose))
                ' ToArray is taken inside Try, before the Finally block closes the stream.
                res = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return res
        End Function

    End Class
End Namespace
