' Holds one Glas record and converts it to and from a byte array through ITransformable. SizeOf
' presizes the ArchiveStream, Serialize writes six fields through Utility.Serialize, and
' Deserialize reads them back in that same order. The two Single arrays have three elements each,
' and their setters copy into them instead of replacing them. Clone returns an instance with its
' own arrays.
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Glas
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class TMKglas

        Implements ISimpleCloneable(Of TMKglas)

        Implements ITransformable


        Private m_iSatzart As Short
        Private m_iLgtype As Short
        ''' <summary>
        ''' An upper bound of 2 gives ex and eVs three Singles each. Their setters refuse any other
        ''' length.
        ''' </summary>
        Private m_ex(2) As Single
        Private m_eVs(2) As Single
        Private m_iGlasdicke As Short
        Private m_eFalzTiefe As Single


        ''' <summary>
        ''' Zero-fills ex and eVs through Utility.Initialize. The arrays already exist from the
        ''' field declarations.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.ex, 0.0!)
            Utility.Initialize(Me.eVs, 0.0!)
        End Sub


        ''' <summary>
        ''' Calls MyBase.New, not the parameterless constructor, so the Initialize calls are
        ''' skipped. The field initializers still create both three-element arrays before
        ''' Deserialize runs.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()
            Me.Deserialize(transformation)
        End Sub


        Public Property iSatzart() As Short
            Get
                Return m_iSatzart
            End Get
            Set(ByVal value As Short)
                m_iSatzart = value
            End Set
        End Property

        Public Property iLgtype() As Short
            Get
                Return m_iLgtype
            End Get
            Set(ByVal value As Short)
                m_iLgtype = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the live array, so element writes skip the setter. The setter throws
        ''' on Nothing or on a length other than three, and otherwise copies the values in.
        ''' </summary>
        Public Property ex() As Single()
            Get
                Return m_ex
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_ex.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ex, value.Length)
            End Set
        End Property

        Public Property eVs() As Single()
            Get
                Return m_eVs
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eVs.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eVs, value.Length)
            End Set
        End Property

        Public Property iGlasdicke() As Short
            Get
                Return m_iGlasdicke
            End Get
            Set(ByVal value As Short)
                m_iGlasdicke = value
            End Set
        End Property

        Public Property eFalzTiefe() As Single
            Get
                Return m_eFalzTiefe
            End Get
            Set(ByVal value As Single)
                m_eFalzTiefe = value
            End Set
        End Property


        #Region "ITransformable"

        ''' <summary>
        ''' The version is reported only through the Version property and is not written by
        ''' Serialize.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        ''' <summary>
        ''' Reads iSatzart, iLgtype, ex, eVs, iGlasdicke and eFalzTiefe positionally, in exactly the
        ''' order Serialize writes them. Swapping iGlasdicke and eFalzTiefe on only one side would
        ''' misread both values. Finally closes the stream on success or failure.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.iSatzart)
                Utility.Deserialize(stream, Me.iLgtype)
                Utility.Deserialize(stream, Me.ex)
                Utility.Deserialize(stream, Me.eVs)
                Utility.Deserialize(stream, Me.iGlasdicke)
                Utility.Deserialize(stream, Me.eFalzTiefe)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Presizes the stream with SizeOf, so a field added here must also be added to SizeOf,
        ''' Deserialize and Clone. The result is taken inside Try, so Finally closes the stream
        ''' before the return.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.iSatzart))
                stream.WriteBytes(Utility.Serialize(Me.iLgtype))
                stream.WriteBytes(Utility.Serialize(Me.ex))
                stream.WriteBytes(Utility.Serialize(Me.eVs))
                stream.WriteBytes(Utility.Serialize(Me.iGlasdicke))
                stream.WriteBytes(Utility.Serialize(Me.eFalzTiefe))
                Serialize = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Function

        ''' <summary>
        ''' Here Clone is the return variable. The scalar fields are copied by value, and the arrays
        ''' are copied into the clone's own arrays, so no storage is shared with the original.
        ''' </summary>
        Public Overloads Function Clone() As TMKglas Implements ISimpleCloneable(Of TMKglas).Clone

            Clone = New TMKglas
            Clone.iSatzart = Me.iSatzart
            Clone.iLgtype = Me.iLgtype
            Array.Copy(Me.ex, Clone.ex, Me.ex.Length)
            Array.Copy(Me.eVs, Clone.eVs, Me.eVs.Length)
            Clone.iGlasdicke = Me.iGlasdicke
            Clone.eFalzTiefe = Me.eFalzTiefe

        End Function

        ''' <summary>
        ''' Sums Utility.SizeOf for the same six fields Serialize writes. Serialize uses this total
        ''' as the stream's starting size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return Utility.SizeOf(Me.iSatzart) + _
                    Utility.SizeOf(Me.iLgtype) + _
                    Utility.SizeOf(Me.ex) + _
                    Utility.SizeOf(Me.eVs) + _
                    Utility.SizeOf(Me.iGlasdicke) + _
                    Utility.SizeOf(Me.eFalzTiefe)

        End Function

        #End Region

    End Class

End Namespace
