' Stores an index and two single-precision values and converts them to and from a byte array for
' ITransformable. Serialize sizes its stream from SizeOf and writes iIdx, eLU and eRO in that
' order, and Deserialize reads them back in the same order. The byte-array constructor simply runs
' Deserialize on a fresh instance. The three lists in SizeOf, Serialize and Deserialize must stay
' in step whenever a field is added or reordered.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class Griffhilfseite
        Implements ISimpleCloneable(Of Griffhilfseite)
        Implements ITransformable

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

        Public Property eLU() As Single
            Get
                Return m_eLU
            End Get
            Set(ByVal value As Single)
                m_eLU = value
            End Set
        End Property

        Public Property eRO() As Single
            Get
                Return m_eRO
            End Get
            Set(ByVal value As Single)
                m_eRO = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the constant s_Version (1). Serialize does not write this number into the bytes,
        ''' so the array carries no version marker of its own.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The Finally block closes the stream even when a read fails. The failure still
        ''' propagates, and values read before it may already have replaced the old ones.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, iIdx)
                Utility.Deserialize(ms, eLU)
                Utility.Deserialize(ms, eRO)
            Finally
                ms.Flush()
                ms.Close()
            End Try
        End Sub

        Public Function Clone() As Griffhilfseite Implements ISimpleCloneable(Of Griffhilfseite).Clone
            Dim tCloned As Griffhilfseite

            tCloned = New Griffhilfseite()
            tCloned.iIdx = iIdx
            tCloned.eLU = eLU
            tCloned.eRO = eRO
            Return tCloned

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            size += Utility.SizeOf(iIdx)
            size += Utility.SizeOf(eLU)
            size += Utility.SizeOf(eRO)
            Return size

        End Function

        ''' <summary>
        ''' ar is taken from the stream inside the Try, before Finally flushes and closes it.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ms As New ArchiveStream(SizeOf())
            Dim ar() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(iIdx))
                ms.WriteBytes(Utility.Serialize(eLU))
                ms.WriteBytes(Utility.Serialize(eRO))
                ar = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ar
        End Function

        Private Const s_Version As Integer = 1

        Private m_iIdx As Int16
        Private m_eLU As Single
        Private m_eRO As Single

    End Class

End Namespace
