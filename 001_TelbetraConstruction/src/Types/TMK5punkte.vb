' Holds one Zusatz-Punkte record as mutable fields and converts it to and from a flat byte array
' through ITransformable. Serialize sizes an ArchiveStream with SizeOf and writes each field
' through Utility.Serialize. Deserialize reads the fields back through Utility.Deserialize in the
' same order. SizeOf, Serialize, Deserialize and Clone must therefore list the same fields in the
' same sequence. The two Single arrays have a length fixed by their declarations, and their
' setters copy into them instead of replacing them.
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Zusatz-Punkte
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class TMK5punkte

        Implements ISimpleCloneable(Of TMK5punkte)

        Implements ITransformable


        Private m_satzart As Short
        Private m_lgtype As Short
        Private m_kz As Char
        ''' <summary>
        ''' With an upper bound of 5, x and vs each hold six Singles. The setters reject any other
        ''' length, so six stays the length for the life of the object.
        ''' </summary>
        Private m_x(5) As Single
        Private m_vs(5) As Single
        Private m_awinkel As Single
        Private m_iWas As Short
        Private m_iLage As Short
        Private m_lfdnr As Short
        Private m_lspnr As Integer


        ''' <summary>
        ''' Zero-fills both arrays through Utility.Initialize. The arrays themselves already exist,
        ''' because their field declarations create them.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.x, 0.0!)
            Utility.Initialize(Me.vs, 0.0!)
        End Sub


        ''' <summary>
        ''' Builds a record directly from bytes. It calls MyBase.New rather than the parameterless
        ''' constructor, so the Initialize calls are skipped. The field initializers still create
        ''' the six-element arrays before Deserialize fills them.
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
        ''' The getter returns the live array, so a write such as x(0) = 1.5 changes this record
        ''' without passing the setter's checks. The setter copies element by element. A
        ''' five-element argument, for example, fails the length test against six and throws
        ''' ArgumentOutOfRangeException.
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

        Public Property awinkel() As Single
            Get
                Return m_awinkel
            End Get
            Set(ByVal value As Single)
                m_awinkel = value
            End Set
        End Property

        Public Property iWas() As Short
            Get
                Return m_iWas
            End Get
            Set(ByVal value As Short)
                m_iWas = value
            End Set
        End Property

        Public Property iLage() As Short
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Short)
                m_iLage = value
            End Set
        End Property

        Public Property lfdnr() As Short
            Get
                Return m_lfdnr
            End Get
            Set(ByVal value As Short)
                m_lfdnr = value
            End Set
        End Property


        ''' <summary>
        ''' BAU-Leistungsnummer
        ''' </summary>
        Public Property lspnr() As Integer
            Get
                Return m_lspnr
            End Get
            Set(ByVal value As Integer)
                m_lspnr = value
            End Set
        End Property


        #Region "ITransformable"

        ''' <summary>
        ''' The version is exposed only through this property. Serialize does not write it into the
        ''' byte array.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        ''' <summary>
        ''' Reads the fields positionally, in exactly the order Serialize writes them. Reordering,
        ''' adding or removing a field on only one side shifts every later value. The Finally block
        ''' closes the stream even if a read throws.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.satzart)
                Utility.Deserialize(stream, Me.lgtype)
                Utility.Deserialize(stream, Me.kz)
                Utility.Deserialize(stream, Me.x)
                Utility.Deserialize(stream, Me.vs)
                Utility.Deserialize(stream, Me.awinkel)
                Utility.Deserialize(stream, Me.iWas)
                Utility.Deserialize(stream, Me.iLage)
                Utility.Deserialize(stream, Me.lfdnr)
                Utility.Deserialize(stream, Me.lspnr)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

        ''' <summary>
        ''' The stream is presized from SizeOf, so a new field must be added here, in SizeOf and in
        ''' Deserialize together. The result is assigned to the function name inside Try, and
        ''' Finally closes the stream before the array is returned.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.satzart))
                stream.WriteBytes(Utility.Serialize(Me.lgtype))
                stream.WriteBytes(Utility.Serialize(Me.kz))
                stream.WriteBytes(Utility.Serialize(Me.x))
                stream.WriteBytes(Utility.Serialize(Me.vs))
                stream.WriteBytes(Utility.Serialize(Me.awinkel))
                stream.WriteBytes(Utility.Serialize(Me.iWas))
                stream.WriteBytes(Utility.Serialize(Me.iLage))
                stream.WriteBytes(Utility.Serialize(Me.lfdnr))
                stream.WriteBytes(Utility.Serialize(Me.lspnr))
                Serialize = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Function

        ''' <summary>
        ''' Inside the function, the name Clone is the return variable, so each following line fills
        ''' the new instance. The arrays are copied into the clone's own six-element arrays, so
        ''' later edits to x or vs on either object do not reach the other.
        ''' </summary>
        Public Overloads Function Clone() As TMK5punkte Implements ISimpleCloneable(Of TMK5punkte).Clone

            Clone = New TMK5punkte
            Clone.satzart = Me.satzart
            Clone.lgtype = Me.lgtype
            Clone.kz = Me.kz
            Array.Copy(Me.x, Clone.x, Me.x.Length)
            Array.Copy(Me.vs, Clone.vs, Me.vs.Length)
            Clone.awinkel = Me.awinkel
            Clone.iWas = Me.iWas
            Clone.iLage = Me.iLage
            Clone.lfdnr = Me.lfdnr
            Clone.lspnr = Me.lspnr

        End Function

        ''' <summary>
        ''' Sums Utility.SizeOf over the same ten fields that Serialize writes. Serialize uses this
        ''' total as the stream's initial size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return Utility.SizeOf(Me.satzart) + _
                    Utility.SizeOf(Me.lgtype) + _
                    Utility.SizeOf(Me.kz) + _
                    Utility.SizeOf(Me.x) + _
                    Utility.SizeOf(Me.vs) + _
                    Utility.SizeOf(Me.awinkel) + _
                    Utility.SizeOf(Me.iWas) + _
                    Utility.SizeOf(Me.iLage) + _
                    Utility.SizeOf(Me.lfdnr) + _
                    Utility.SizeOf(Me.lspnr)

        End Function

        #End Region

    End Class


End Namespace
