' Record of two Integers, a Boolean and a Short, which it can clone and convert to and from bytes.
' Serialize sizes its archive with SizeOf and writes lPos, lLg, bPut and iIdx. Deserialize, also
' called by the byte-array constructor, reads them back in that same order.
Option Explicit On
Option Strict On

Namespace Types

    Public NotInheritable Class BinBelegInfo
        Implements ISimpleCloneable(Of BinBelegInfo)
        Implements ITransformable

        Private m_lPos As Integer
        Private m_lLg As Integer
        Private m_bPut As Boolean
        Private m_iIdx As Short

        ''' <summary>
        ''' Exposed only through Version. The serialized bytes contain no version field.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()

        End Sub

        Public Sub New(transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        Public Property lPos As Integer
            Get
                Return Me.m_lPos
            End Get
            Set(value As Integer)
                Me.m_lPos = value
            End Set
        End Property

        Public Property lLg As Integer
            Get
                Return Me.m_lLg
            End Get
            Set(value As Integer)
                Me.m_lLg = value
            End Set
        End Property

        Public Property bPut As Boolean
            Get
                Return Me.m_bPut
            End Get
            Set(value As Boolean)
                Me.m_bPut = value
            End Set
        End Property

        Public Property iIdx As Short
            Get
                Return Me.m_iIdx
            End Get
            Set(value As Short)
                Me.m_iIdx = value
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return BinBelegInfo.s_Version
            End Get
        End Property

        ''' <summary>
        ''' The field order here must mirror Serialize. Inserting or reordering a field on only one
        ''' side shifts every later read.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim archive As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, Me.lPos)
                Utility.Deserialize(archive, Me.lLg)
                Utility.Deserialize(archive, Me.bPut)
                Utility.Deserialize(archive, Me.iIdx)
            Finally
                ' Closing in Finally releases the archive even when a read throws.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        Public Function Clone() As BinBelegInfo Implements ISimpleCloneable(Of BinBelegInfo).Clone
            Return New BinBelegInfo() With {
                .lPos = Me.lPos,
                .lLg = Me.lLg,
                .bPut = Me.bPut,
                .iIdx = Me.iIdx
            }
        End Function

        ''' <summary>
        ''' Must stay in step with Serialize, because its total is the starting capacity given to
        ''' the archive.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                   Utility.SizeOf(Me.lPos) +
                   Utility.SizeOf(Me.lLg) +
                   Utility.SizeOf(Me.bPut) +
                   Utility.SizeOf(Me.iIdx)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim transformation As Byte() = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(Me.lPos))
                archive.WriteBytes(Utility.Serialize(Me.lLg))
                archive.WriteBytes(Utility.Serialize(Me.bPut))
                archive.WriteBytes(Utility.Serialize(Me.iIdx))

                ' The bytes are captured here, before Finally closes the archive.
                transformation = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return transformation
        End Function
    End Class

End Namespace
