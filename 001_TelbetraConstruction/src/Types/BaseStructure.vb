' Defines a family of sealed fixed-length byte containers, each wrapping one private array whose
' size comes from its declaration, where Visual Basic's upper bound plus one gives the element
' count. Every class has the same shape. The parameterless constructor hands the array to
' Utility.Initialize with a zero byte, the other constructor fills it through Deserialize, and the
' y setter copies in only arrays of exactly that length. Serialize sizes an ArchiveStream from
' SizeOf and writes Utility.Serialize(y), and Deserialize reads y back through
' Utility.Deserialize. Each class reports Version 1, but SizeOf counts the version as 0 bytes and
' Serialize writes only y. Clone returns an instance with its own copy of the bytes.
Imports System.Runtime.CompilerServices

Imports Telbetra.Framework
Imports Telbetra.Framework.Transformations

Namespace Types

#Region "Byte-Array-Klasse"

    ''' <summary>
    ''' Holds exactly 4 bytes, because m_y(3) declares upper bound 3 and so indices 0 to 3.
    ''' NotInheritable means no subclass can add fields that Serialize and SizeOf would ignore.
    ''' </summary>
    Public NotInheritable Class Byte2S
        Implements ISimpleCloneable(Of Byte2S)
        Implements ITransformable

#Region "Strukturvariablen"

        ''' <summary>
        ''' The field initializer allocates the array before either constructor body runs, so
        ''' Initialize and Deserialize always work on a 4-element array. The length never changes
        ''' afterwards because the setter copies into this array instead of replacing it.
        ''' </summary>
        Private m_y(3) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            ' The getter returns m_y itself, so the backing array is what Utility.Initialize
            ' receives, together with a zero byte as the value.
            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Nothing in this constructor assigns to transformation, so passing it ByRef leaves the
        ''' caller's variable pointing at the same array. Deserialize fills the array that the field
        ''' initializer has already allocated.
        ''' </summary>
        Public Sub New(ByRef transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                ' Returns the live backing array, not a copy. Writing y(i) changes this instance
                ' directly, and any caller holding the reference also sees later changes,
                ' including those made by Deserialize.
                Return m_y

            End Get
            Set

                ' The null check must come first, because value.Length in the next test would
                ' otherwise fail on a null array.
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' For example, assigning a 3-byte or a 5-byte array throws
                ' ArgumentOutOfRangeException. Only a 4-byte array passes, which keeps the fixed
                ' length intact.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                ' Copying the elements instead of storing value keeps the caller's array separate,
                ' so edits the caller makes to it later never reach this instance.
                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        ''' <summary>
        ''' Reported only through the Version property. Neither SizeOf nor Serialize puts it into
        ''' the byte stream.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            ' Wraps the incoming bytes in an archive stream, from which Utility.Deserialize reads
            ' the content of y.
            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Because y yields m_y, the read targets the instance's own backing storage rather
                ' than a temporary array.
                Utility.Deserialize(ar, y)

            Finally

                ' Runs even when Utility.Deserialize throws, so malformed input still flushes and
                ' closes the archive before the exception propagates to the caller or constructor.
                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte2S Implements ISimpleCloneable(Of Byte2S).Clone

            ' The new instance's parameterless constructor gives it its own 4-byte array, so the
            ' copy that follows is a full copy of the bytes, and later edits to either object's y
            ' stay separate.
            Dim copy As Byte2S = New Byte2S

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' The total is only what Utility.SizeOf reports for y. The version term adds 0, which
            ' keeps SizeOf in step with Serialize, since Serialize writes no version.
            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The archive is created from SizeOf, so SizeOf must describe exactly what the Try
            ' block writes.
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ar.WriteBytes(Utility.Serialize(y))

                ' The Return expression is evaluated before the Finally block runs, so ToArray
                ' captures the written bytes before Flush and Close.
                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 30 bytes, twice the number in the type name, because m_y(29) declares upper bound 29.
    ''' Byte30X has the same length but is a separate type.
    ''' </summary>
    Public NotInheritable Class Byte15
        Implements ISimpleCloneable(Of Byte15)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(29) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            ' Hands the 30-element backing array to Utility.Initialize with a zero fill value. A
            ' new .NET byte array already holds zeros.
            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Unlike Byte2S, the parameter is passed by value. The bytes still go through Deserialize
        ''' into the 30-byte field that already exists.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' A 15-byte array, matching the type name, throws ArgumentOutOfRangeException
                ' here, as do 29 or 31 bytes. Only 30 bytes are accepted.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Reads into the existing 30-element array rather than allocating a new one,
                ' because the getter hands out m_y.
                Utility.Deserialize(ar, y)

            Finally

                ' The Finally block releases the archive on both success and failure of the read.
                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte15 Implements ISimpleCloneable(Of Byte15).Clone

            ' Starts from a fresh Byte15 and copies all 30 bytes into it, so the clone shares no
            ' array with the original.
            Dim copy As Byte15 = New Byte15

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' Utility.Serialize's encoding of the 30 bytes is the archive's whole content,
                ' with no header before it.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 300 bytes, because m_y(299) declares upper bound 299.
    ''' </summary>
    Public NotInheritable Class Byte150
        Implements ISimpleCloneable(Of Byte150)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(299) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so Deserialize always reads into a 300-byte
        ''' array.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                ' Returns the backing array itself. Callers who index into it mutate this object
                ' and are not working on a copy.
                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' A 150-byte array throws ArgumentOutOfRangeException even though it matches the
                ' type name. Only 300 elements pass.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Fills the 300-byte backing array from the archive through the array reference
                ' that y returns.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte150 Implements ISimpleCloneable(Of Byte150).Clone

            ' The clone gets its own 300-byte array, and Array.Copy then transfers Me.y.Length,
            ' which is 300, elements.
            Dim copy As Byte150 = New Byte150

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' Only y's serialized size counts, because the version adds 0 bytes.
            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ar.WriteBytes(Utility.Serialize(y))

                ' ToArray runs before the Finally block closes the archive.
                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 32 bytes, because m_y(31) declares upper bound 31, the same length as Byte32. The two
    ''' types are distinct and nothing here converts between them.
    ''' </summary>
    Public NotInheritable Class Byte16
        Implements ISimpleCloneable(Of Byte16)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(31) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        Public Sub New(transformation As Byte())

            ' Deserialize runs after the field initializer, so it fills a 32-element array.
            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' Accepts only 32-byte arrays. A 16-byte array throws ArgumentOutOfRangeException.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' The read targets the live 32-byte array that y exposes.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte16 Implements ISimpleCloneable(Of Byte16).Clone

            ' Copies 32 bytes into a separately allocated Byte16, so the two instances never
            ' alias.
            Dim copy As Byte16 = New Byte16

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' The output consists only of the serialized 32 bytes, matching what SizeOf
                ' counts.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 34 bytes, because m_y(33) declares upper bound 33.
    ''' </summary>
    Public NotInheritable Class Byte17
        Implements ISimpleCloneable(Of Byte17)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(33) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' The 34-byte array already exists when Deserialize runs in this body.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' Any length other than 34 throws ArgumentOutOfRangeException, so a 17-byte array
                ' is rejected.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Deserializes into the instance's own 34-element array, not a temporary one.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte17 Implements ISimpleCloneable(Of Byte17).Clone

            ' A fresh Byte17 supplies a separate 34-byte buffer for the copy.
            Dim copy As Byte17 = New Byte17

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' The SizeOf value sizes the archive in Serialize, so it must stay equal to what
            ' Utility.Serialize(y) writes.
            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 38 bytes, because m_y(37) declares upper bound 37.
    ''' </summary>
    Public NotInheritable Class Byte19
        Implements ISimpleCloneable(Of Byte19)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(37) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Deserialize fills the already allocated 38-byte field.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' A 19-byte array throws ArgumentOutOfRangeException. The setter passes only 38
                ' bytes.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Reads into the 38-element backing array through the reference that y returns.
                Utility.Deserialize(ar, y)

            Finally

                ' The archive is closed whether or not the read succeeds.
                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte19 Implements ISimpleCloneable(Of Byte19).Clone

            ' The copy receives its own 38 bytes, so edits to the clone leave the original
            ' unchanged.
            Dim copy As Byte19 = New Byte19

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 2 bytes, because m_y(1) declares upper bound 1, and is the smallest container here.
    ''' </summary>
    Public NotInheritable Class Byte2
        Implements ISimpleCloneable(Of Byte2)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(1) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            ' Initializes both elements of the backing array through Utility.Initialize with a
            ' zero byte.
            Utility.Initialize(y, CByte(0))

        End Sub

        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' For example, a 1-byte or 3-byte value throws ArgumentOutOfRangeException. Only
                ' exactly 2 bytes are copied in.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Reads the two bytes into the existing backing array.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte2 Implements ISimpleCloneable(Of Byte2).Clone

            ' Allocates a separate 2-byte Byte2 and then copies both bytes into it.
            Dim copy As Byte2 = New Byte2

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' Writes the encoding of both bytes, which is all that SizeOf accounts for.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 40 bytes, because m_y(39) declares upper bound 39. Byte20X is the 20-byte variant.
    ''' </summary>
    Public NotInheritable Class Byte20
        Implements ISimpleCloneable(Of Byte20)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(39) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' The 40-byte array exists before Deserialize runs, because field initializers precede the
        ''' constructor body.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' Rejects a 20-byte array with ArgumentOutOfRangeException. Only 40 bytes match.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Populates the live 40-element array that y returns.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte20 Implements ISimpleCloneable(Of Byte20).Clone

            ' The clone's array is its own, so the copy of 40 bytes leaves no shared state.
            Dim copy As Byte20 = New Byte20

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' The archive holds only Utility.Serialize(y), with no version written before it.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 2200 bytes, because m_y(2199) declares upper bound 2199. Every instance allocates this
    ''' buffer in its field initializer, and every Clone allocates another one.
    ''' </summary>
    Public NotInheritable Class Byte2000
        Implements ISimpleCloneable(Of Byte2000)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(2199) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            ' Passes the 2200-byte backing array to Utility.Initialize with a zero byte.
            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Deserialize reads into the already allocated 2200-element array, so input meant for a
        ''' 2000-byte buffer meets a 2200-byte target.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' A 2000-byte array throws ArgumentOutOfRangeException. Only exactly 2200 bytes
                ' are accepted.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' The read goes into the 2200-byte backing array through the reference that y
                ' exposes.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte2000 Implements ISimpleCloneable(Of Byte2000).Clone

            ' Allocates a second 2200-byte buffer for the copy, so memory use doubles for each
            ' clone.
            Dim copy As Byte2000 = New Byte2000

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ar.WriteBytes(Utility.Serialize(y))

                ' ToArray runs before the Finally block, so the returned array survives the Close.
                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 20 bytes, because m_y(19) declares upper bound 19. Unlike Byte20, which holds 40, the
    ''' element count here equals the number in the name.
    ''' </summary>
    Public NotInheritable Class Byte20X
        Implements ISimpleCloneable(Of Byte20X)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(19) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' The 20-byte field is allocated before this body calls Deserialize.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' Only 20-element arrays pass. Forty bytes, Byte20's length, throw
                ' ArgumentOutOfRangeException.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Fills the 20-byte array in place through y.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte20X Implements ISimpleCloneable(Of Byte20X).Clone

            ' Copies 20 bytes into an independently allocated Byte20X.
            Dim copy As Byte20X = New Byte20X

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' Writes only the serialized 20 bytes, consistent with SizeOf.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 430 bytes, because m_y(429) declares upper bound 429.
    ''' </summary>
    Public NotInheritable Class Byte215
        Implements ISimpleCloneable(Of Byte215)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(429) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Deserialize targets the 430-byte array created by the field initializer.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' A 215-byte array throws ArgumentOutOfRangeException. Only 430 elements match
                ' m_y.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Reads into the 430-element backing array.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte215 Implements ISimpleCloneable(Of Byte215).Clone

            ' The clone owns a separate 430-byte array, into which all bytes are copied.
            Dim copy As Byte215 = New Byte215

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' The size is Utility.SizeOf(y) alone, because the version term is 0.
            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 44 bytes, because m_y(43) declares upper bound 43.
    ''' </summary>
    Public NotInheritable Class Byte22
        Implements ISimpleCloneable(Of Byte22)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(43) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Deserialize fills the existing 44-byte field.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' Accepts exactly 44 bytes. A 22-byte value throws ArgumentOutOfRangeException.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Reads into the live 44-element array.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte22 Implements ISimpleCloneable(Of Byte22).Clone

            ' Copies the 44 bytes into a new Byte22 with its own buffer.
            Dim copy As Byte22 = New Byte22

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' Only the encoded 44 bytes are written to the archive.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 48 bytes, because m_y(47) declares upper bound 47.
    ''' </summary>
    Public NotInheritable Class Byte24
        Implements ISimpleCloneable(Of Byte24)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(47) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' The 48-byte array is allocated before Deserialize runs here.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' A 24-byte array throws ArgumentOutOfRangeException. The setter requires 48.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Populates the existing 48-byte backing array.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte24 Implements ISimpleCloneable(Of Byte24).Clone

            ' The fresh Byte24 gives the copy its own 48-byte storage.
            Dim copy As Byte24 = New Byte24

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' The archive content is exactly Utility.Serialize(y), matching SizeOf.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 50 bytes, because m_y(49) declares upper bound 49.
    ''' </summary>
    Public NotInheritable Class Byte25
        Implements ISimpleCloneable(Of Byte25)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(49) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Deserialize reads into the 50-byte field allocated beforehand.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' Only 50-element arrays pass. A 25-byte array throws ArgumentOutOfRangeException.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Reads into the 50-byte array exposed by y.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte25 Implements ISimpleCloneable(Of Byte25).Clone

            ' Copies all 50 bytes into a separately allocated Byte25.
            Dim copy As Byte25 = New Byte25

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' Writes the 50 bytes' encoding and nothing else.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 6 bytes, because m_y(5) declares upper bound 5.
    ''' </summary>
    Public NotInheritable Class Byte3
        Implements ISimpleCloneable(Of Byte3)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(5) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Deserialize fills the 6-element array already in place.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' A 3-byte array throws ArgumentOutOfRangeException. Only 6 bytes are accepted.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Reads the six bytes into the existing backing array.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte3 Implements ISimpleCloneable(Of Byte3).Clone

            ' The clone gets its own 6-byte array before the copy.
            Dim copy As Byte3 = New Byte3

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' Writes only the encoded six bytes.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 60 bytes, because m_y(59) declares upper bound 59. Byte30X is the 30-byte variant.
    ''' </summary>
    Public NotInheritable Class Byte30
        Implements ISimpleCloneable(Of Byte30)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(59) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' The 60-byte field exists before this body calls Deserialize.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' A 30-byte array throws ArgumentOutOfRangeException. Only 60 bytes match.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Fills the 60-element array in place.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte30 Implements ISimpleCloneable(Of Byte30).Clone

            ' A fresh Byte30 provides a separate 60-byte array for the copy.
            Dim copy As Byte30 = New Byte30

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' The archive holds only the serialized 60 bytes.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 30 bytes, because m_y(29) declares upper bound 29, the same length as Byte15 and half
    ''' of Byte30.
    ''' </summary>
    Public NotInheritable Class Byte30X
        Implements ISimpleCloneable(Of Byte30X)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(29) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' As in Byte2S, transformation is ByRef but never reassigned, so the caller's variable is
        ''' left unchanged. Deserialize fills the 30-byte field.
        ''' </summary>
        Public Sub New(ByRef transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' Exactly 30 bytes are required. A 60-byte array sized for Byte30 throws
                ' ArgumentOutOfRangeException.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Reads into the existing 30-element backing array.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte30X Implements ISimpleCloneable(Of Byte30X).Clone

            ' Copies the 30 bytes into a new Byte30X with its own array.
            Dim copy As Byte30X = New Byte30X

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' Writes only the encoded 30 bytes, which is what SizeOf reports.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds 32 bytes, because m_y(31) declares upper bound 31, the same length as Byte16, and here
    ''' the element count equals the number in the name.
    ''' </summary>
    Public NotInheritable Class Byte32
        Implements ISimpleCloneable(Of Byte32)
        Implements ITransformable

#Region "Strukturvariablen"

        Private m_y(31) As Byte

#End Region

#Region "Konstruktor"

        Public Sub New()

            Utility.Initialize(y, CByte(0))

        End Sub

        ''' <summary>
        ''' Deserialize runs on the 32-byte array allocated by the field initializer.
        ''' </summary>
        Public Sub New(transformation As Byte())

            Deserialize(transformation)

        End Sub

#End Region

#Region "Properties"

        Public Property y As Byte()
            Get

                Return m_y

            End Get
            Set

                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' Only 32-element arrays pass. A 16-byte array throws ArgumentOutOfRangeException.
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If

                Array.Copy(value, m_y, value.Length)

            End Set
        End Property

#End Region

#Region "ITransformable Support"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get

                Return s_Version

            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim ar As New IO.ArchiveStream(transformation)

            Try

                ' Populates the live 32-byte array that y returns.
                Utility.Deserialize(ar, y)

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Sub

        Public Function Clone() As Byte32 Implements ISimpleCloneable(Of Byte32).Clone

            ' The clone receives an independent 32-byte array holding the same values.
            Dim copy As Byte32 = New Byte32

            Array.Copy(Me.y, copy.y, Me.y.Length)

            Return copy

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return (
                0 + ' Version <Integer>
                Utility.SizeOf(y)
                )

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New IO.ArchiveStream(SizeOf)

            Try

                ' The archive contains only Utility.Serialize(y), with no version before it.
                ar.WriteBytes(Utility.Serialize(y))

                Return ar.ToArray()

            Finally

                ar.Flush()
                ar.Close()

            End Try

        End Function

#End Region

    End Class

#End Region

End Namespace
