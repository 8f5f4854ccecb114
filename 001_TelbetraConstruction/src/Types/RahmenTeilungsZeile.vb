' Holds one Single and three Int16 values, and converts them to and from a byte array. SizeOf sums
' the field sizes so that Serialize can allocate its ArchiveStream exactly. Serialize writes
' eMass, iWasPfNr, iZaehler and iNenner in that order, and Deserialize reads the same order back.
' Adding or moving a field means changing SizeOf, Serialize, Deserialize and Clone together.
Namespace Types

	Public NotInheritable Class RahmenTeilungsZeile
        Implements ISimpleCloneable(Of RahmenTeilungsZeile)
        Implements ITransformable

        ''' <summary>
        ''' Exposed through Version only; the serialized bytes carry no version.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Every field comes from the array, which must follow the order Serialize writes.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Property eMass As Single

        Property iWasPfNr As Int16

        Property iZaehler As Int16

        Property iNenner As Int16


#Region "Interface ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Values are stored as read, without any range check.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ar As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, eMass)
                Utility.Deserialize(ar, iWasPfNr)
                Utility.Deserialize(ar, iZaehler)
                Utility.Deserialize(ar, iNenner)
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All four fields are value types, so the copy shares nothing with the original.
        ''' </summary>
        Public Function Clone() As RahmenTeilungsZeile Implements ISimpleCloneable(Of RahmenTeilungsZeile).Clone
            Return New RahmenTeilungsZeile With {
                .eMass = Me.eMass,
                .iWasPfNr = Me.iWasPfNr,
                .iZaehler = Me.iZaehler,
                .iNenner = Me.iNenner
            }
        End Function

        ''' <summary>
        ''' Must match Serialize exactly, because Serialize sizes its buffer from this total.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim iSize As Integer = 0
            iSize += Utility.SizeOf(Me.eMass)
            iSize += Utility.SizeOf(Me.iWasPfNr)
            iSize += Utility.SizeOf(Me.iZaehler)
            iSize += Utility.SizeOf(Me.iNenner)
            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim returnValue As Byte() = Nothing

            Dim ar As New Framework.IO.ArchiveStream(Me.SizeOf)
            Try
                ar.WriteBytes(Utility.Serialize(Me.eMass))
                ar.WriteBytes(Utility.Serialize(Me.iWasPfNr))
                ar.WriteBytes(Utility.Serialize(Me.iZaehler))
                ar.WriteBytes(Utility.Serialize(Me.iNenner))
                ' Read before the Finally block closes the stream.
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
