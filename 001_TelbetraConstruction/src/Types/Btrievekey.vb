' Holds one key description of seven fields: three Short values, two Byte values and two Byte4
' blocks. It converts that record to a byte array and back in one fixed order. SizeOf gives the
' size that Serialize hands to its ArchiveStream. Deserialize, also run by the byte-array
' constructor, reads the fields back in the same sequence. BtrieveCreate holds three of these and
' passes them to the same Utility sizing, serializing and deserializing calls, and to Clone, when
' it handles its own record.
Imports Telbetra.Framework

Namespace Types
    Public NotInheritable Class Btrievekey
        Implements ISimpleCloneable(Of Btrievekey)
        Implements ITransformable

        ' Constants
        Private Const s_Version As Integer = 1

        ' Fields
        Private m_keyposition As Short
        Private m_keylength As Short
        Private m_keyflags As Short
        ''' <summary>
        ''' Both Byte4 fields are created here, so Deserialize has objects to read into and Clone
        ''' can call Clone on them. Their setters refuse Nothing.
        ''' </summary>
        Private m_keynotused As New Byte4
        Private m_extkeytype As Byte
        Private m_nullvalue As Byte
        Private m_keyreserved As New Byte4

        ' Properties
        Public Property keyposition As Short
            Get
                Return m_keyposition
            End Get
            Set(ByVal value As Short)
                m_keyposition = value
            End Set
        End Property

        Public Property keylength As Short
            Get
                Return m_keylength
            End Get
            Set(ByVal value As Short)
                m_keylength = value
            End Set
        End Property

        Public Property keyflags As Short
            Get
                Return m_keyflags
            End Get
            Set(ByVal value As Short)
                m_keyflags = value
            End Set
        End Property

        ''' <summary>
        ''' Stores the caller's Byte4 by reference. A later change to that object shows up in this
        ''' key. keyreserved behaves the same way.
        ''' </summary>
        Public Property keynotused As Byte4
            Get
                Return m_keynotused
            End Get
            Set(value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_keynotused = value
            End Set
        End Property

        Public Property extkeytype As Byte
            Get
                Return m_extkeytype
            End Get
            Set(ByVal value As Byte)
                m_extkeytype = value
            End Set
        End Property

        Public Property nullvalue As Byte
            Get
                Return m_nullvalue
            End Get
            Set(ByVal value As Byte)
                m_nullvalue = value
            End Set
        End Property

        Public Property keyreserved As Byte4
            Get
                Return m_keyreserved
            End Get
            Set(value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_keyreserved = value
            End Set
        End Property

        ' Constructor
        Public Sub New()
            ' do nothing
        End Sub

        ''' <summary>
        ''' Field initializers run first, so keynotused and keyreserved exist before Deserialize
        ''' fills them from the bytes.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Me.Deserialize(transformation)
        End Sub

        ' ITransformable -------------------------------------------------------

        Public ReadOnly Property Version As Integer _
            Implements ITransformable.Version

            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) _
            Implements ITransformable.Deserialize

            ' The read order is keyposition, keylength, keyflags, keynotused, extkeytype,
            ' nullvalue, then keyreserved. Serialize must write in exactly this order, or every
            ' field after the first difference is misread.
            Dim stream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.keyposition)
                Utility.Deserialize(stream, Me.keylength)
                Utility.Deserialize(stream, Me.keyflags)
                Utility.Deserialize(stream, Me.keynotused)
                Utility.Deserialize(stream, Me.extkeytype)
                Utility.Deserialize(stream, Me.nullvalue)
                Utility.Deserialize(stream, Me.keyreserved)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As Btrievekey _
            Implements ISimpleCloneable(Of Btrievekey).Clone

            ' Value fields are copied directly. The two Byte4 fields are replaced by their own
            ' clones, so the new key does not share them with this one.
            Clone = New Btrievekey
            Clone.keyposition = Me.keyposition
            Clone.keylength = Me.keylength
            Clone.keyflags = Me.keyflags
            Clone.keynotused = Me.keynotused.Clone
            Clone.extkeytype = Me.extkeytype
            Clone.nullvalue = Me.nullvalue
            Clone.keyreserved = Me.keyreserved.Clone

        End Function

        Public Function SizeOf() As Integer _
            Implements ITransformable.SizeOf

            ' The total follows the same seven fields as Serialize. BtrieveCreate's SizeOf counts
            ' each embedded key through Utility.SizeOf, so a field added here also changes that
            ' total.
            SizeOf = 0 +
            Utility.SizeOf(Me.keyposition) +
            Utility.SizeOf(Me.keylength) +
            Utility.SizeOf(Me.keyflags) +
            Utility.SizeOf(Me.keynotused) +
            Utility.SizeOf(Me.extkeytype) +
            Utility.SizeOf(Me.nullvalue) +
            Utility.SizeOf(Me.keyreserved)
        End Function

        Public Function Serialize() As Byte() _
            Implements ITransformable.Serialize

            ' The stream is opened with SizeOf and filled in Deserialize order. ToArray runs
            ' inside Try, before Finally flushes and closes the stream.
            Dim stream As New Framework.IO.ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.keyposition))
                stream.WriteBytes(Utility.Serialize(Me.keylength))
                stream.WriteBytes(Utility.Serialize(Me.keyflags))
                stream.WriteBytes(Utility.Serialize(Me.keynotused))
                stream.WriteBytes(Utility.Serialize(Me.extkeytype))
                stream.WriteBytes(Utility.Serialize(Me.nullvalue))
                stream.WriteBytes(Utility.Serialize(Me.keyreserved))

                Return stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Function

    End Class
End Namespace
