' Holds two Int16 values, iIdx and iSchicht, and converts them to and from a byte array through
' ArchiveStream. Serialize writes iIdx then iSchicht into a stream sized by SizeOf. Deserialize,
' which the byte-array constructor also runs, reads them back in that order. Clone copies both
' values, and equality stays the default reference comparison.
Namespace Types
    Public NotInheritable Class ZsatzUpdate
        Implements ISimpleCloneable(Of ZsatzUpdate)
        Implements ITransformable

        ''' <summary>
        ''' Reported through Version only; the byte array carries no version marker.
        ''' </summary>
        Private Const s_Version As Integer = 1

#Region "Public-Properties"
#End Region

#Region "Public-Interface"
        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property iIdx() As Int16
            Get
                Return m_iIdx
            End Get
            Set(ByVal value As Int16)
                m_iIdx = value
            End Set
        End Property

        Public Property iSchicht() As Int16
            Get
                Return m_iSchicht
            End Get
            Set(ByVal value As Int16)
                m_iSchicht = value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The read order must match Serialize's write order; swapping the two lines would put
        ''' iSchicht's bytes into iIdx.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(Of Int16)(stream, iIdx)
                Utility.Deserialize(Of Int16)(stream, iSchicht)
            Finally
                ' Flushes and closes the stream even when a read throws.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As ZsatzUpdate Implements ISimpleCloneable(Of ZsatzUpdate).Clone
            Return New ZsatzUpdate With {
                .iIdx = Me.iIdx,
                .iSchicht = Me.iSchicht}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Serialize uses this sum as the stream's starting size, so it must cover the same
            ' fields that Serialize writes.
            Return 0 + Utility.SizeOf(Of Int16)(Me.iIdx) + Utility.SizeOf(Of Int16)(Me.iSchicht)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            Dim transformation() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Of Int16)(iIdx))
                stream.WriteBytes(Utility.Serialize(Of Int16)(iSchicht))
                ' The array is taken before the Finally block closes the stream.
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation
        End Function
#End Region

#Region "Non-Public Interface"
        Private m_iIdx As Int16
        Private m_iSchicht As Int16
#End Region
    End Class

End Namespace
