' Holds three Short values, iRot, iGruen and iBlau, and converts them to and from a byte array.
' SizeOf gives the buffer size that Serialize allocates. Serialize writes the three fields in that
' order and Deserialize reads them back in the same order, so these methods and Clone must list
' the fields alike.
Namespace Types

	Public NotInheritable Class RGBwert
        Implements ISimpleCloneable(Of RGBwert)
        Implements ITransformable

        ''' <summary>
        ''' Returned by Version only; it is not part of the serialized bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Expects bytes in the layout Serialize writes: iRot, then iGruen, then iBlau.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Property iRot As Short

        Property iGruen As Short

        Property iBlau As Short


#Region "Interface ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The Finally closes the stream even if one of the three reads throws.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ar As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, iRot)
                Utility.Deserialize(ar, iGruen)
                Utility.Deserialize(ar, iBlau)
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The three Shorts are value types, so the clone is fully independent of the original.
        ''' </summary>
        Public Function Clone() As RGBwert Implements ISimpleCloneable(Of RGBwert).Clone
            Return New RGBwert With {
                .iRot = Me.iRot,
                .iGruen = Me.iGruen,
                .iBlau = Me.iBlau
            }
        End Function

        ''' <summary>
        ''' Serialize sizes its stream from this total.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim iSize As Integer = 0
            iSize += Utility.SizeOf(Me.iRot)
            iSize += Utility.SizeOf(Me.iGruen)
            iSize += Utility.SizeOf(Me.iBlau)
            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim returnValue As Byte() = Nothing

            Dim ar As New Framework.IO.ArchiveStream(Me.SizeOf)
            Try
                ar.WriteBytes(Utility.Serialize(Me.iRot))
                ar.WriteBytes(Utility.Serialize(Me.iGruen))
                ar.WriteBytes(Utility.Serialize(Me.iBlau))
                ' Read before the Finally closes the stream.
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
