' Holds three Single values and one Short, and converts them to and from a byte array. SizeOf
' gives the size that Serialize allocates. Serialize writes x, y, wi and snr in that order, and
' Deserialize reads them back the same way, so these methods and Clone must list the fields
' identically. Version is reported but not stored in the bytes.
Namespace Types

	Public NotInheritable Class reihenfolge
        Implements ISimpleCloneable(Of reihenfolge)
        Implements ITransformable

        ''' <summary>
        ''' Returned by Version only; Serialize does not write it.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Every field is read from the array, which must hold the layout Serialize produces.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Property x As Single

        Property y As Single

        Property wi As Single

        Property snr As Short


#Region "Interface ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The field order here mirrors Serialize. Swapping x and y here alone would put each value
        ''' into the other field.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ar As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, x)
                Utility.Deserialize(ar, y)
                Utility.Deserialize(ar, wi)
                Utility.Deserialize(ar, snr)
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All fields are value types, so the copy is fully independent.
        ''' </summary>
        Public Function Clone() As reihenfolge Implements ISimpleCloneable(Of reihenfolge).Clone
            Return New reihenfolge With {
                .x = Me.x,
                .y = Me.y,
                .wi = Me.wi,
                .snr = Me.snr
            }
        End Function

        ''' <summary>
        ''' Serialize allocates its stream from this total, so it must count the same four fields.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim iSize As Integer = 0
            iSize += Utility.SizeOf(Me.x)
            iSize += Utility.SizeOf(Me.y)
            iSize += Utility.SizeOf(Me.wi)
            iSize += Utility.SizeOf(Me.snr)
            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim returnValue As Byte() = Nothing

            Dim ar As New Framework.IO.ArchiveStream(Me.SizeOf)
            Try
                ar.WriteBytes(Utility.Serialize(Me.x))
                ar.WriteBytes(Utility.Serialize(Me.y))
                ar.WriteBytes(Utility.Serialize(Me.wi))
                ar.WriteBytes(Utility.Serialize(Me.snr))
                ' Taken before the Finally closes the stream.
                returnValue = ar.ToArray
            Finally
                ar.Flush()
                ar.Close()
            End Try

            Return returnValue
        End Function

#End Region

    End Class

End Namespace
