' Represents a connection record: a Char code, a Short pointer, two seven-element Single
' coordinate arrays and a Short flag. It can be cloned, turned into a byte array and rebuilt from
' one. Serialize sizes an ArchiveStream with SizeOf, then writes the fields in the order kz, ptr,
' x, y, erlaubt. Deserialize and the byte-array constructor read them back in that same order, so
' all three methods must list the fields identically, or stored bytes land in the wrong fields.
Namespace Types
    Public NotInheritable Class Taverbindung : Implements ISimpleCloneable(Of Taverbindung)
        Implements ITransformable

        Private m_kz As Char                             '2  Kennzeichen der Verbindungslinien

        Private m_ptr As Short                           '4  Pointer auf aktuelle Fraktion bzw. Rec-String
        ''' <summary>
        ''' New Single(6) {} gives seven elements, indices 0 to 6, and the x and y setters keep that
        ''' length fixed.
        ''' </summary>
        Private m_x() As Single = New Single( 6  ) {}    '28  bei Mehrfachverbindung 4-8 X-Werte in Ben.Einheit
        Private m_y() As Single = New Single( 6  ) {}    '28  bei Mehrfachverbindung 4-8 Y-Werte in Ben.Einheit
        Private m_erlaubt As Short                       '2  Verbindung der Objekte erlaubt, welches im Prophandler geprüft und in Teilschiebunden gesetzt wird

        Private Const s_Version As Integer = 1
        Public Sub New()
            Utility.Initialize(x, 0F)
            Utility.Initialize(y, 0F)
        End Sub

        ''' <summary>
        ''' Builds an instance straight from serialized bytes. The field initializers have already
        ''' created the seven-element x and y arrays, but Utility.Initialize is not called on this
        ''' path.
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
        Public Property ptr As Short
            Get
                Return m_ptr
            End Get
            Set(ByVal value As Short)
                m_ptr = value
            End Set
        End Property
        Public Property x As Single()
            Get
                Return m_x
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Any array assigned here must have exactly seven elements, or
                ' ArgumentOutOfRangeException is raised and the stored values stay as they were.
                If m_x.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property
        Public Property y As Single()
            Get
                Return m_y
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_y.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_y, value.Length)
            End Set
        End Property
        Public Property erlaubt As Short
            Get
                Return m_erlaubt
            End Get
            Set(ByVal value As Short)
                m_erlaubt = value
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            ' The Finally block flushes and closes the stream even when reading a field throws,
            ' and the exception then propagates to the caller.
            Try
                Utility.Deserialize(stream, kz)
                Utility.Deserialize(stream, ptr)
                Utility.Deserialize(stream, x)
                Utility.Deserialize(stream, y)
                Utility.Deserialize(stream, erlaubt)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As Taverbindung Implements ISimpleCloneable(Of Taverbindung).Clone
            Dim other As New Taverbindung
            other.kz = kz
            other.ptr = ptr
            Array.Copy(x, other.x, x.Length)
            Array.Copy(y, other.y, y.Length)
            other.erlaubt = erlaubt
            Return other
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Sums the per-field sizes reported by Utility.SizeOf in the same field order as
            ' Serialize, so the stream can be created at its full length before any write.
            Dim size As Integer = 0
            size += Utility.SizeOf(kz)
            size += Utility.SizeOf(ptr)
            size += Utility.SizeOf(x)
            size += Utility.SizeOf(y)
            size += Utility.SizeOf(erlaubt)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(kz))
                stream.WriteBytes(Utility.Serialize(ptr))
                stream.WriteBytes(Utility.Serialize(x))
                stream.WriteBytes(Utility.Serialize(y))
                stream.WriteBytes(Utility.Serialize(erlaubt))
                ' Taken inside Try, so the bytes are captured before Finally closes the stream.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function
    End Class
End Namespace
