' Represents a segment record holding a Char flag, three Short numbers and two echtkoord values,
' and converts it to and from bytes through ITransformable. Serialize, Deserialize and SizeOf each
' walk these six fields in the same order; that shared order is what lets bytes written by one
' instance be read back into another. Clone makes a deep copy of the two echtkoord members.
Option Strict On
Option Explicit On
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.Interop.BTRIEVE
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.IO

Namespace Types
	
	Public NotInheritable Class segment
        Implements ISimpleCloneable(Of segment), ITransformable

		Private m_kz As Char
		Private m_iOrdner As Short
		Private m_snr As Short
		Private m_segmnr As Short
		''' <summary>
		''' Both echtkoord members start as fresh instances and their setters refuse Nothing, so
		''' reading lkoord or rkoord never yields Nothing.
		''' </summary>
		Private m_lkoord As New echtkoord
		Private m_rkoord As New echtkoord
		
		
        Private Const s_Version As Integer = 1

		''' <summary>
		''' The explicit MyBase.New call has the same effect as the implicit base constructor call;
		''' the fields keep their declared defaults.
		''' </summary>
		Public Sub  New()
			MyBase.New
		End Sub
		
        ''' <summary>
        ''' Field initializers run before this body, so both echtkoord members already exist when
        ''' Deserialize fills them.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property kz As Char
            Get
                Return m_kz
            End Get
            Set(value As Char)
                m_kz = value
            End Set
        End Property

        Public Property iOrdner As Short
            Get
                Return m_iOrdner
            End Get
            Set(value As Short)
                m_iOrdner = value
            End Set
        End Property

        Public Property snr As Short
            Get
                Return m_snr
            End Get
            Set(value As Short)
                m_snr = value
            End Set
        End Property

        Public Property segmnr As Short
            Get
                Return m_segmnr
            End Get
            Set(value As Short)
                m_segmnr = value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the caller's instance, so the caller and this segment share it; Clone
        ''' is what breaks that sharing.
        ''' </summary>
        Public Property lkoord As echtkoord
            Get
                Return m_lkoord
            End Get
            Set(value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_lkoord = value
            End Set
        End Property

        Public Property rkoord As echtkoord
            Get
                Return m_rkoord
            End Get
            Set(value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_rkoord = value
            End Set
        End Property


        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the six fields in Serialize's order, ending with the two echtkoord values. If a
        ''' read throws, the fields read before it keep their new values, and the Finally block
        ''' still closes the stream.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)

            Try
                Utility.Deserialize(archive, kz)
                Utility.Deserialize(archive, iOrdner)
                Utility.Deserialize(archive, snr)
                Utility.Deserialize(archive, segmnr)
                Utility.Deserialize(archive, lkoord)
                Utility.Deserialize(archive, rkoord)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Copies the four scalar fields and clones both echtkoord values, so changing a coordinate
        ''' on the copy leaves the source untouched.
        ''' </summary>
        Public Function Clone() As segment Implements ISimpleCloneable(Of segment).Clone
            Dim copy As New segment()

            copy.kz = kz
            copy.iOrdner = iOrdner
            copy.snr = snr
            copy.segmnr = segmnr
            copy.lkoord = lkoord.Clone()
            copy.rkoord = rkoord.Clone()

            Return copy
        End Function

        ''' <summary>
        ''' Adds up the encoded size of each field in the same order as Serialize. Serialize creates
        ''' its ArchiveStream from this result, so any field added to one method must be added to
        ''' the other.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(kz)
            size += Utility.SizeOf(iOrdner)
            size += Utility.SizeOf(snr)
            size += Utility.SizeOf(segmnr)
            size += Utility.SizeOf(lkoord)
            size += Utility.SizeOf(rkoord)
            Return size
        End Function

        ''' <summary>
        ''' Writes the six fields in the order Deserialize expects, then returns the stream's
        ''' contents from ToArray inside the Try, before the Finally closes the stream. If a write
        ''' throws, nothing is returned and the exception reaches the caller.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf)
            Dim transformation As Byte() = Nothing

            Try
                archive.WriteBytes(Utility.Serialize(kz))
                archive.WriteBytes(Utility.Serialize(iOrdner))
                archive.WriteBytes(Utility.Serialize(snr))
                archive.WriteBytes(Utility.Serialize(segmnr))
                archive.WriteBytes(Utility.Serialize(lkoord))
                archive.WriteBytes(Utility.Serialize(rkoord))
                transformation = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return transformation
        End Function
    End Class
End Namespace
