' Record with two three-element Single arrays and five scalars, which it can clone and convert to
' and from bytes. Serialize writes ePx, then ePy, then the scalars in declaration order, and
' SizeOf gives the archive's starting size. Deserialize, called by the byte-array constructor,
' reads them back in that order. The arrays are created once by their field declarations and are
' only ever copied into, so a reference taken from a getter stays valid for the object's lifetime.
Option Explicit On
Option Strict On

Namespace Types

    Public NotInheritable Class Blendrahmendaten
        Implements ISimpleCloneable(Of Blendrahmendaten)
        Implements ITransformable

        ''' <summary>
        ''' Upper bound 2 gives three elements, at indices 0 to 2. Both array setters reject any
        ''' other length.
        ''' </summary>
        Private m_ePx(2) As Single
        Private m_ePy(2) As Single
        Private m_iAnsSnr As Short
        Private m_iKorrSeite As Short
        Private m_bOfwGr180 As Boolean
        Private m_sVerbArt As Char
        Private m_iVerbTyp As Byte

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Both arrays go through Utility.Initialize with 0.0F. The getter hands over the backing
        ''' array itself, so the call reaches the instance's own storage.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.ePx, 0.0F)
            Utility.Initialize(Me.ePy, 0.0F)
        End Sub

        ''' <summary>
        ''' This constructor skips the Utility.Initialize calls. The arrays still exist from their
        ''' field declarations, and Deserialize works on them.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' Returns the live backing array. Writing ePx(1) through it changes this object directly.
        ''' </summary>
        Public Property ePx As Single()
            Get
                Return Me.m_ePx
            End Get
            Set(value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The length must be exactly three. A two-element array throws
                ' ArgumentOutOfRangeException and leaves the stored values unchanged.
                If (Me.m_ePx.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, Me.m_ePx, value.Length)
            End Set
        End Property

        Public Property ePy As Single()
            Get
                Return Me.m_ePy
            End Get
            Set(value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_ePy.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, Me.m_ePy, value.Length)
            End Set
        End Property

        Public Property iAnsSnr As Short
            Get
                Return Me.m_iAnsSnr
            End Get
            Set(value As Short)
                Me.m_iAnsSnr = value
            End Set
        End Property

        Public Property iKorrSeite As Short
            Get
                Return Me.m_iKorrSeite
            End Get
            Set(value As Short)
                Me.m_iKorrSeite = value
            End Set
        End Property

        Public Property bOfwGr180 As Boolean
            Get
                Return Me.m_bOfwGr180
            End Get
            Set(value As Boolean)
                Me.m_bOfwGr180 = value
            End Set
        End Property

        Public Property sVerbArt As Char
            Get
                Return Me.m_sVerbArt
            End Get
            Set(value As Char)
                Me.m_sVerbArt = value
            End Set
        End Property

        Public Property iVerbTyp As Byte
            Get
                Return Me.m_iVerbTyp
            End Get
            Set(value As Byte)
                Me.m_iVerbTyp = value
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return Blendrahmendaten.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads in exactly the order Serialize writes, arrays first. Any mismatch would misplace
        ''' every later field.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim archive As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, Me.ePx)
                Utility.Deserialize(archive, Me.ePy)
                Utility.Deserialize(archive, Me.iAnsSnr)
                Utility.Deserialize(archive, Me.iKorrSeite)
                Utility.Deserialize(archive, Me.bOfwGr180)
                Utility.Deserialize(archive, Me.sVerbArt)
                Utility.Deserialize(archive, Me.iVerbTyp)
            Finally
                ' Runs even when a read throws, so the archive is closed before the exception
                ' leaves.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Copies the arrays element by element into the new instance's own arrays, so the clone
        ''' never shares array storage with this one.
        ''' </summary>
        Public Function Clone() As Blendrahmendaten Implements ISimpleCloneable(Of Blendrahmendaten).Clone
            Dim clonedInstance As New Blendrahmendaten

            System.Array.Copy(Me.ePx, clonedInstance.ePx, Me.ePx.Length)
            System.Array.Copy(Me.ePy, clonedInstance.ePy, Me.ePy.Length)
            clonedInstance.iAnsSnr = Me.iAnsSnr
            clonedInstance.iKorrSeite = Me.iKorrSeite
            clonedInstance.bOfwGr180 = Me.bOfwGr180
            clonedInstance.sVerbArt = Me.sVerbArt
            clonedInstance.iVerbTyp = Me.iVerbTyp

            Return clonedInstance
        End Function

        ''' <summary>
        ''' Covers both arrays and all five scalars, the same set Serialize writes. The total
        ''' becomes the archive's starting size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                   Utility.SizeOf(Me.ePx) +
                   Utility.SizeOf(Me.ePy) +
                   Utility.SizeOf(Me.iAnsSnr) +
                   Utility.SizeOf(Me.iKorrSeite) +
                   Utility.SizeOf(Me.bOfwGr180) +
                   Utility.SizeOf(Me.sVerbArt) +
                   Utility.SizeOf(Me.iVerbTyp)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim transformation As Byte() = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(Me.ePx))
                archive.WriteBytes(Utility.Serialize(Me.ePy))
                archive.WriteBytes(Utility.Serialize(Me.iAnsSnr))
                archive.WriteBytes(Utility.Serialize(Me.iKorrSeite))
                archive.WriteBytes(Utility.Serialize(Me.bOfwGr180))
                archive.WriteBytes(Utility.Serialize(Me.sVerbArt))
                archive.WriteBytes(Utility.Serialize(Me.iVerbTyp))

                ' Taken inside the Try, so the bytes exist before Finally closes the archive.
                transformation = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return transformation
        End Function
    End Class

End Namespace
