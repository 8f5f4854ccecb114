' Holds one Beschläge record and converts it to and from a byte array through ITransformable.
' SizeOf presizes the ArchiveStream, Serialize writes each field through Utility.Serialize, and
' Deserialize reads the fields back in the identical order. Besides two three-element Single
' arrays, the record carries two FixedString fields. Their widths come from the field
' declarations, and their setters keep those widths. Clone produces a copy with its own arrays and
' newly constructed FixedString instances.
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Beschläge
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class TMKbeschlag

        Implements ISimpleCloneable(Of TMKbeschlag)

        Implements ITransformable


        Private m_satzart As Short
        Private m_lgtype As Short
        Private m_kz As Char
        ''' <summary>
        ''' An upper bound of 2 gives x and vs three Singles each. The setters refuse arrays of any
        ''' other length.
        ''' </summary>
        Private m_x(2) As Single
        Private m_vs(2) As Single
        Private m_feldnr As Short
        ''' <summary>
        ''' The width of 5 is fixed here. The kbez setter builds every new value with this field's
        ''' current Length, not with the width of the assigned object.
        ''' </summary>
        Private m_kbez As New Text.FixedString(5)
        Private m_breite As Single
        Private m_hoehe As Single
        Private m_lPtrLSM As Integer
        ''' <summary>
        ''' The same scheme applies to frei, with a declared width of 8.
        ''' </summary>
        Private m_frei As New Text.FixedString(8)


        ''' <summary>
        ''' Zero-fills x and vs. The two FixedString fields are already created by their
        ''' initializers.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.x, 0.0!)
            Utility.Initialize(Me.vs, 0.0!)
        End Sub

        ''' <summary>
        ''' Calls MyBase.New instead of the parameterless constructor, so no Initialize call runs.
        ''' The field initializers have still created the three-element arrays and the width-5 and
        ''' width-8 FixedStrings before Deserialize overwrites them.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()
            Me.Deserialize(transformation)
        End Sub

        Public Property satzart() As Short
            Get
                Return m_satzart
            End Get
            Set(ByVal value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype() As Short
            Get
                Return m_lgtype
            End Get
            Set(ByVal value As Short)
                m_lgtype = value
            End Set
        End Property

        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the live array, so callers can change elements directly. The setter
        ''' throws on Nothing or on any length other than three, and otherwise copies the values
        ''' into the existing array.
        ''' </summary>
        Public Property x() As Single()
            Get
                Return m_x
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_x.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Public Property vs() As Single()
            Get
                Return m_vs
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_vs.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        Public Property feldnr() As Short
            Get
                Return m_feldnr
            End Get
            Set(ByVal value As Short)
                m_feldnr = value
            End Set
        End Property


        ''' <summary>
        ''' Klartext
        ''' </summary>
        Public Property kbez() As Text.FixedString
            Get
                Return m_kbez
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Stores a new FixedString built from the argument at m_kbez.Length, rather than
                ' the caller's own object. The width of kbez is therefore taken from the field,
                ' not from whatever FixedString is assigned.
                m_kbez = New Text.FixedString(m_kbez.Length, value)
            End Set
        End Property

        Public Property breite() As Single
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single)
                m_breite = value
            End Set
        End Property

        Public Property hoehe() As Single
            Get
                Return m_hoehe
            End Get
            Set(ByVal value As Single)
                m_hoehe = value
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf Bildschirm-Elemente
        ''' </summary>
        Public Property lPtrLSM() As Integer
            Get
                Return m_lPtrLSM
            End Get
            Set(ByVal value As Integer)
                m_lPtrLSM = value
            End Set
        End Property

        Public Property frei() As Text.FixedString
            Get
                Return m_frei
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Like kbez, but it keeps the width of frei, which is 8.
                m_frei = New Text.FixedString(m_frei.Length, value)
            End Set
        End Property


        #Region "ITransformable"

        ''' <summary>
        ''' This version number is reported only through the Version property. Serialize does not
        ''' write it into the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        ''' <summary>
        ''' There are eleven fields, read positionally in the same order Serialize writes them, with
        ''' kbez between feldnr and breite and frei last. Any change to one side without the other
        ''' misreads every following field. Finally closes the stream even when a read fails.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.satzart)
                Utility.Deserialize(stream, Me.lgtype)
                Utility.Deserialize(stream, Me.kz)
                Utility.Deserialize(stream, Me.x)
                Utility.Deserialize(stream, Me.vs)
                Utility.Deserialize(stream, Me.feldnr)
                Utility.Deserialize(stream, Me.kbez)
                Utility.Deserialize(stream, Me.breite)
                Utility.Deserialize(stream, Me.hoehe)
                Utility.Deserialize(stream, Me.lPtrLSM)
                Utility.Deserialize(stream, Me.frei)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

        ''' <summary>
        ''' The stream is presized with SizeOf. A field added here must also be added to SizeOf,
        ''' Deserialize and Clone, in the same position. The array is taken inside Try, so Finally
        ''' still closes the stream before the function returns.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.satzart))
                stream.WriteBytes(Utility.Serialize(Me.lgtype))
                stream.WriteBytes(Utility.Serialize(Me.kz))
                stream.WriteBytes(Utility.Serialize(Me.x))
                stream.WriteBytes(Utility.Serialize(Me.vs))
                stream.WriteBytes(Utility.Serialize(Me.feldnr))
                stream.WriteBytes(Utility.Serialize(Me.kbez))
                stream.WriteBytes(Utility.Serialize(Me.breite))
                stream.WriteBytes(Utility.Serialize(Me.hoehe))
                stream.WriteBytes(Utility.Serialize(Me.lPtrLSM))
                stream.WriteBytes(Utility.Serialize(Me.frei))
                Serialize = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Function

        ''' <summary>
        ''' The name Clone is the function's return variable. The arrays are copied into the clone's
        ''' own three-element arrays. Each FixedString is cloned, and the setter then wraps it in
        ''' another new instance at the clone's width.
        ''' </summary>
        Public Overloads Function Clone() As TMKbeschlag Implements ISimpleCloneable(Of TMKbeschlag).Clone

            Clone = New TMKbeschlag
            Clone.satzart = Me.satzart
            Clone.lgtype = Me.lgtype
            Clone.kz = Me.kz
            Array.Copy(Me.x, Clone.x, Me.x.Length)
            Array.Copy(Me.vs, Clone.vs, Me.vs.Length)
            Clone.feldnr = Me.feldnr
            Clone.kbez = Me.kbez.Clone
            Clone.breite = Me.breite
            Clone.hoehe = Me.hoehe
            Clone.lPtrLSM = Me.lPtrLSM
            Clone.frei = Me.frei.Clone

        End Function

        ''' <summary>
        ''' Sums Utility.SizeOf over the same eleven fields Serialize writes. Serialize uses the
        ''' total as the initial stream size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return Utility.SizeOf(Me.satzart) + _
                    Utility.SizeOf(Me.lgtype) + _
                    Utility.SizeOf(Me.kz) + _
                    Utility.SizeOf(Me.x) + _
                    Utility.SizeOf(Me.vs) + _
                    Utility.SizeOf(Me.feldnr) + _
                    Utility.SizeOf(Me.kbez) + _
                    Utility.SizeOf(Me.breite) + _
                    Utility.SizeOf(Me.hoehe) + _
                    Utility.SizeOf(Me.lPtrLSM) + _
                    Utility.SizeOf(Me.frei)

        End Function

        #End Region

    End Class

End Namespace
