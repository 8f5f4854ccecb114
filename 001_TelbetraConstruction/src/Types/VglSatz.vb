' Pairs two record identification numbers, the comparison one and the new one, and converts them
' to and from bytes. Serialize allocates an ArchiveStream of SizeOf bytes and writes lNrVgl, then
' lNrNeu. Deserialize reads them in that same order, so this order is the layout both sides depend
' on.
Namespace Types

    Public NotInheritable Class VglSatz
        Implements ISimpleCloneable(Of VglSatz), ITransformable

        ''' <summary>
        ''' Satzidentifikationsnummern
        ''' </summary>
        Public Property lNrVgl As Integer

        ''' <summary>
        '''Satzidentifikationsnummern
        ''' </summary>
        Public Property lNrNeu As Integer

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Both numbers stay at 0 until Deserialize overwrites them from the bytes.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub


#Region "Serialization"
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Version of VglSatz
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ams As New Framework.IO.ArchiveStream(transformation)
            Try
                ' lNrVgl must be read first because Serialize writes it first. Both values are
                ' Integers, so a swapped order would exchange the two numbers without any error.
                Utility.Deserialize(ams, lNrVgl)
                Utility.Deserialize(ams, lNrNeu)
            Finally
                ' Closing the stream in Finally releases it even if reading fails.
                ams.Flush()
                ams.Close()
            End Try
        End Sub

        Public Function Clone() As VglSatz Implements ISimpleCloneable(Of VglSatz).Clone
            Dim t As New VglSatz
            t.lNrVgl = lNrVgl
            t.lNrNeu = lNrNeu
            Return t
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(lNrVgl)
            size += Utility.SizeOf(lNrNeu)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ams As New Framework.IO.ArchiveStream(SizeOf)
            Dim s() As Byte = Nothing
            Try
                ams.WriteBytes(Utility.Serialize(lNrVgl))
                ams.WriteBytes(Utility.Serialize(lNrNeu))
                s = ams.ToArray
            Finally
                ams.Flush()
                ams.Close()
            End Try
            Return s
        End Function
#End Region
    End Class

End Namespace
