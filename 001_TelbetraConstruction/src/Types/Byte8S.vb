' Keeps a fixed 16-byte buffer and moves it to and from a byte array through ITransformable.
' Deserialize wraps the input in an ArchiveStream and lets Utility.Deserialize fill the existing
' buffer. Serialize writes the buffer into a stream sized by SizeOf and returns the stream's
' contents. Clone copies the bytes into a new instance. The setter takes only same-length arrays
' and copies them, so the buffer keeps its size and identity for the life of the object.
Imports System.IO

Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
	Public NotInheritable Class Byte8S
        Inherits Object
		Implements ISimpleCloneable(Of Byte8S)
        Implements ITransformable

#Region "interner Datencontainer"

        Private Const s_Version As Integer = 1

#End Region

#Region "Konstruktoren/Destruktoren"

        Public Sub New()

            Utility.Initialize(Me.y, CByte(0))

        End Sub

        Public Sub New(transformation() As Byte)
            Deserialize(transformation)
        End Sub

#End Region 'Konstruktoren/Destruktoren

		#Region "Eigenschaften"

        ''' <summary>
        ''' The bound 15 gives 16 bytes. The field is created before any constructor body runs, so
        ''' New(transformation) can deserialize straight into it.
        ''' </summary>
        Private m_y(15) As Byte
        Public Property y() As Byte()
            Get
                ' Hands out the internal array rather than a copy, so writes through it change
                ' this instance.
                Return m_y
            End Get
            Set(value() As Byte)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' A 15- or 17-byte array is rejected here. The copy below keeps the caller's array
                ' separate from the field.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_y, value.Length)
            End Set
        End Property

		#End Region 'Eigenschaften

		#Region "Aktionen"

        ''' <param name="transformation">Ãœberführung Byte8S ({Structure} To {byte[]})</param>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.y)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

        Public Function Clone() As Byte8S Implements ISimpleCloneable(Of Byte8S).Clone

            Dim result As New Byte8S
            System.Array.Copy(Me.y, result.y, Me.y.Length)
            Return result

        End Function

        ''' <summary>
        ''' SizeOf(Byte8S)
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return _
                Utility.SizeOf(Me.y)

        End Function

        ''' <returns>Ãœberführung Byte8S ({Structure} To {byte[]})</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim stream As New ArchiveStream(SizeOf())
            Dim transformation() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.y))
                ' The result is taken before Finally closes the stream. If writing throws, the
                ' exception propagates and nothing is returned.
                transformation = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation

        End Function

#End Region 'Methoden

        #Region "Version"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

    End Class 'Byte8S

End Namespace
