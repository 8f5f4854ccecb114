' Holds one record of an 11-wide FixedString and three five-element arrays (two Short, one
' Single), and converts it to and from bytes through the ITransformable members. SizeOf sums bez,
' qptr, breite and eckptr. Serialize passes that total to a new ArchiveStream and writes the four
' members in that order. Deserialize reads them back in the same order. Clone copies each array
' element by element into the new instance's own arrays. The member order in the three transform
' methods is the byte layout and must stay identical across them.
Namespace Types

    Public NotInheritable Class THSvorsatzrahmensystem
        Implements ITransformable
        Implements ISimpleCloneable(Of THSvorsatzrahmensystem)

        Private m_bez As New Text.FixedString(11)
        ''' <summary>
        ''' Upper bound 4 gives five elements in each of the three arrays. The setters never change
        ''' these lengths.
        ''' </summary>
        Private m_qptr(4) As Short
        Private m_breite(4) As Single
        Private m_eckptr(4) As Short

        Public Sub New()
            ' Fills the three arrays with zero. The byte-array constructor skips these calls, but
            ' the arrays still exist at five elements from their declarations.
            Initialize(qptr, 0S)
            Initialize(breite, 0F)
            Initialize(eckptr, 0S)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            ' Field initializers have already created bez at width 11 and the three five-element
            ' arrays before Deserialize reads into them.
            Deserialize(transformation)
        End Sub

        Public Property bez As Text.FixedString
            Get
                Return m_bez
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_bez = New Text.FixedString(m_bez.Length, value)
            End Set
        End Property

        Public Property qptr As Short()
            Get
                Return m_qptr
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The array is never replaced. A value of four or six elements throws, and a
                ' five-element one is copied into place.
                If m_qptr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_qptr, value.Length)
            End Set
        End Property

        Public Property breite As Single()
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_breite.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_breite, value.Length)
            End Set
        End Property

        Public Property eckptr As Short()
            Get
                Return m_eckptr
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eckptr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eckptr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Returned by Version. It is not part of the bytes written by Serialize.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim _stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(transformation)
            Try
                ' Same order as Serialize: bez, qptr, breite, eckptr. Changing one side alone
                ' misplaces every following member.
                Utility.Deserialize(_stream, bez)
                Utility.Deserialize(_stream, qptr)
                Utility.Deserialize(_stream, breite)
                Utility.Deserialize(_stream, eckptr)
            Finally
                ' Runs even if a read throws, and the exception still propagates.
                _stream.Flush()
                _stream.Close()
            End Try
        End Sub

        Public Function Clone() As THSvorsatzrahmensystem Implements ISimpleCloneable(Of THSvorsatzrahmensystem).Clone
            Dim _returnValue As New THSvorsatzrahmensystem
            ' Goes through the setter, so the cloned FixedString is re-wrapped at width 11.
            _returnValue.bez = Me.bez.Clone
            ' The new instance's getters return its live arrays, so Array.Copy fills them directly
            ' without the length-checked setters.
            Array.Copy(Me.qptr, _returnValue.qptr, Me.qptr.Length)
            Array.Copy(Me.breite, _returnValue.breite, Me.breite.Length)
            Array.Copy(Me.eckptr, _returnValue.eckptr, Me.eckptr.Length)
            Return _returnValue
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim _sizeOf As Integer = 0

            _sizeOf += Utility.SizeOf(bez)
            _sizeOf += Utility.SizeOf(qptr)
            _sizeOf += Utility.SizeOf(breite)
            _sizeOf += Utility.SizeOf(eckptr)

            Return _sizeOf
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf is computed before any write, so it must count every member written below.
            Dim _stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf)
            Dim _returnValue As Byte() = Nothing
            Try
                _stream.WriteBytes(Utility.Serialize(bez))
                _stream.WriteBytes(Utility.Serialize(qptr))
                _stream.WriteBytes(Utility.Serialize(breite))
                _stream.WriteBytes(Utility.Serialize(eckptr))

                ' The bytes are read out before Finally closes the stream. On a failed write, the
                ' exception skips the Return.
                _returnValue = _stream.ToArray
            Finally
                _stream.Flush()
                _stream.Close()
            End Try
            Return _returnValue
        End Function
    End Class

End Namespace
