' Holds one Flügelaufbild record and converts it to and from a byte array through ITransformable.
' SizeOf presizes an ArchiveStream, Serialize writes the eight fields through Utility.Serialize,
' and Deserialize reads them back in the same order. All four arrays have three elements, fixed by
' their declarations, and their setters copy into them rather than replacing them. Unlike the
' five-point and Beschläge records, this layout has no kz field, and it stores awinkel and lspnr
' as arrays instead of single values.
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Flügelaufbild
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class TMKflgaufBld

        Implements ISimpleCloneable(Of TMKflgaufBld)

        Implements ITransformable


        Private m_satzart As Short
        Private m_lgtype As Short
        ''' <summary>
        ''' An upper bound of 2 gives x, vs, awinkel and lspnr three elements each. Every array
        ''' setter rejects any other length.
        ''' </summary>
        Private m_x(2) As Single
        Private m_vs(2) As Single
        Private m_awinkel(2) As Single
        Private m_lspnr(2) As Integer
        Private m_feldnr As Short
        ''' <summary>
        ''' The width of system is fixed at 11 here. The setter keeps this width for every later
        ''' assignment.
        ''' </summary>
        Private m_system As New Text.FixedString(11)


        ''' <summary>
        ''' Zero-fills all four arrays, the three Single arrays with 0.0 and lspnr with the Integer
        ''' 0.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.x, 0.0!)
            Utility.Initialize(Me.vs, 0.0!)
            Utility.Initialize(Me.awinkel, 0.0!)
            Utility.Initialize(Me.lspnr, 0)
        End Sub


        ''' <summary>
        ''' Calls MyBase.New rather than the parameterless constructor, so the Initialize calls do
        ''' not run. The field initializers have still created the arrays and the width-11
        ''' FixedString before Deserialize fills them.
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

        ''' <summary>
        ''' The getter returns the live array, so callers can change single angles in place. The
        ''' setter throws on Nothing or on a length other than three, then copies the values element
        ''' by element.
        ''' </summary>
        Public Property awinkel() As Single()
            Get
                Return m_awinkel
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_awinkel.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_awinkel, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' BAU-Leistungsnummer
        ''' </summary>
        Public Property lspnr() As Integer()
            Get
                Return m_lspnr
            End Get
            Set(ByVal value As Integer())
                ' The same rules apply here to the Integer array as to the Single arrays: Nothing
                ' throws ArgumentNullException, a length other than three throws
                ' ArgumentOutOfRangeException, and a valid argument is copied into the existing
                ' array.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_lspnr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_lspnr, value.Length)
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

        Public Property system() As Text.FixedString
            Get
                Return m_system
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Wraps the argument in a new FixedString at m_system.Length, so the field never
                ' adopts the caller's object or its width.
                m_system = New Text.FixedString(m_system.Length, value)
            End Set
        End Property


        #Region "ITransformable"

        ''' <summary>
        ''' This version is exposed only through the Version property and is not part of the
        ''' serialized bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        ''' <summary>
        ''' The read order is satzart, lgtype, the four arrays, feldnr, then system, matching
        ''' Serialize exactly. No kz sits between lgtype and x, so bytes laid out for a record that
        ''' has kz would be misread from the third field on. Finally closes the stream even if a
        ''' read throws.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.satzart)
                Utility.Deserialize(stream, Me.lgtype)

                Utility.Deserialize(stream, Me.x)
                Utility.Deserialize(stream, Me.vs)
                Utility.Deserialize(stream, Me.awinkel)
                Utility.Deserialize(stream, Me.lspnr)
                Utility.Deserialize(stream, Me.feldnr)
                Utility.Deserialize(stream, Me.system)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

        ''' <summary>
        ''' The stream is presized from SizeOf, so SizeOf, this method and Deserialize must change
        ''' together. The array is assigned inside Try, so the stream is closed before it is
        ''' returned.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.satzart))
                stream.WriteBytes(Utility.Serialize(Me.lgtype))
                stream.WriteBytes(Utility.Serialize(Me.x))
                stream.WriteBytes(Utility.Serialize(Me.vs))
                stream.WriteBytes(Utility.Serialize(Me.awinkel))
                stream.WriteBytes(Utility.Serialize(Me.lspnr))
                stream.WriteBytes(Utility.Serialize(Me.feldnr))
                stream.WriteBytes(Utility.Serialize(Me.system))
                Serialize = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Function

        ''' <summary>
        ''' Copies all four arrays into the clone's own three-element arrays, so the two objects
        ''' share no array storage. system is cloned, and then the setter rebuilds it at the clone's
        ''' width.
        ''' </summary>
        Public Overloads Function Clone() As TMKflgaufBld Implements ISimpleCloneable(Of TMKflgaufBld).Clone

            Clone = New TMKflgaufBld
            Clone.satzart = Me.satzart
            Clone.lgtype = Me.lgtype
            Array.Copy(Me.x, Clone.x, Me.x.Length)
            Array.Copy(Me.vs, Clone.vs, Me.vs.Length)
            Array.Copy(Me.awinkel, Clone.awinkel, Me.awinkel.Length)
            Array.Copy(Me.lspnr, Clone.lspnr, Me.lspnr.Length)
            Clone.feldnr = Me.feldnr
            Clone.system = Me.system.Clone

        End Function

        ''' <summary>
        ''' Adds Utility.SizeOf for the same eight fields Serialize writes. This sum is the initial
        ''' capacity of the serialization stream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return Utility.SizeOf(Me.satzart) + _
                    Utility.SizeOf(Me.lgtype) + _
                    Utility.SizeOf(Me.x) + _
                    Utility.SizeOf(Me.vs) + _
                    Utility.SizeOf(Me.awinkel) + _
                    Utility.SizeOf(Me.lspnr) + _
                    Utility.SizeOf(Me.feldnr) + _
                    Utility.SizeOf(Me.system)

        End Function

        #End Region

    End Class

End Namespace
