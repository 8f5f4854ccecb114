' Holds a Char code and four Short numbers, with Clone and byte serialization through Utility and
' ArchiveStream. SizeOf, Serialize and Deserialize all handle the fields in the order kz, bnr,
' bnrn, pfnr, unr. That shared order is what lets bytes from Serialize be read back by Deserialize
' or the byte-array constructor. Version returns the constant 1 for every instance.
Namespace Types
    Public NotInheritable Class Tbldnachbld : Implements ISimpleCloneable(Of Tbldnachbld)
        Implements ITransformable

        Private m_kz As Char
        Private m_bnr As Short
        Private m_bnrn As Short
        Private m_pfnr As Short
        Private m_unr As Short
        Private Const s_Version As Integer = 1
        ''' <summary>
        ''' Leaves kz at ChrW(0) and the four numbers at zero.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Builds the instance directly from bytes written by Serialize.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property kz As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property
        Public Property bnr As Short
            Get
                Return m_bnr
            End Get
            Set(ByVal value As Short)
                m_bnr = value
            End Set
        End Property
        Public Property bnrn As Short
            Get
                Return m_bnrn
            End Get
            Set(ByVal value As Short)
                m_bnrn = value
            End Set
        End Property
        Public Property pfnr As Short
            Get
                Return m_pfnr
            End Get
            Set(ByVal value As Short)
                m_pfnr = value
            End Set
        End Property
        Public Property unr As Short
            Get
                Return m_unr
            End Get
            Set(ByVal value As Short)
                m_unr = value
            End Set
        End Property
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                ' The order must match Serialize. Because the four Short fields share a type, a
                ' swap would not fail but would exchange values, for example bnr with bnrn.
                Utility.Deserialize(stream, kz)
                Utility.Deserialize(stream, bnr)
                Utility.Deserialize(stream, bnrn)
                Utility.Deserialize(stream, pfnr)
                Utility.Deserialize(stream, unr)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub
        Public Function Clone() As Tbldnachbld Implements ISimpleCloneable(Of Tbldnachbld).Clone
            ' All five fields are value types, so assigning them gives a fully independent copy.
            Dim other As New Tbldnachbld
            other.kz = kz
            other.bnr = bnr
            other.bnrn = bnrn
            other.pfnr = pfnr
            other.unr = unr
            Return other
        End Function
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            ' Summed in serialization order, so the stream gets its full size before writing.
            size += Utility.SizeOf(kz)
            size += Utility.SizeOf(bnr)
            size += Utility.SizeOf(bnrn)
            size += Utility.SizeOf(pfnr)
            size += Utility.SizeOf(unr)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(kz))
                stream.WriteBytes(Utility.Serialize(bnr))
                stream.WriteBytes(Utility.Serialize(bnrn))
                stream.WriteBytes(Utility.Serialize(pfnr))
                stream.WriteBytes(Utility.Serialize(unr))
                ' Read inside Try, so the array is taken before Finally closes the stream; a
                ' failing write still reaches the caller after cleanup.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function
    End Class
End Namespace
