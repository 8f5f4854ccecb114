' Holds five Int16 values (lage, idnr, anzahl, lgtype and folge) and converts them to and from
' bytes through ArchiveStream. Serialize sizes the stream with SizeOf and writes the fields in
' that order. Deserialize reads them back in the same order, either from a whole array or from a
' region given by index and length, so a caller can pass a buffer that holds more than this
' header. The byte-array constructor deserializes immediately. Clone copies the five values
' directly, without serializing.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class datenheader
        Implements ISimpleCloneable(Of datenheader), ITransformable

#Region " Constructor "
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Immutable Deep-Clone Constructor
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Reads the whole array through the one-argument Deserialize, which forwards to the
            ' index and length overload.
            Deserialize(transformation)
        End Sub
#End Region


#Region " ITransformable "
#Region " Version "
        Const s_Version As Integer = 1
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
#End Region

#Region " Factory "
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            ' Forwards with offset 0 and the full length. A Nothing array fails here at
            ' transformation.Length, before any stream is created.
            Deserialize(transformation, 0, transformation.Length)
        End Sub

        Public Sub Deserialize(ByVal transformation As Byte(), ByVal index As Integer, ByVal length As Integer)
            ' The stream is built over the index and length region of the array, so the five reads
            ' start at index rather than at the array's first byte.
            Dim stream As New ArchiveStream(transformation, index, length)
            Try
                ' Read order must be lage, idnr, anzahl, lgtype, folge, matching the writes in
                ' Serialize.
                Utility.Deserialize(stream, Me.lage)
                Utility.Deserialize(stream, Me.idnr)
                Utility.Deserialize(stream, Me.anzahl)
                Utility.Deserialize(stream, Me.lgtype)
                Utility.Deserialize(stream, Me.folge)
            Finally
                ' Closed in Finally, so the stream is released even if a read throws.
                stream.Flush()
                stream.Close()
            End Try
        End Sub
#End Region

#Region " ISimpleCloneable "
        ''' <summary>
        ''' Deep clone factory method
        ''' </summary>
        Public Function Clone() As datenheader Implements ISimpleCloneable(Of datenheader).Clone
            Return New datenheader With
                {
                    .lage = Me.lage,
                    .idnr = Me.idnr,
                    .anzahl = Me.anzahl,
                    .lgtype = Me.lgtype,
                    .folge = Me.folge
                }
        End Function
#End Region

#Region " Inquiries "
        ''' <summary>
        ''' Presizes the stream in Serialize, so it has to cover exactly the five fields written
        ''' there.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + Utility.SizeOf(Me.lage) + Utility.SizeOf(Me.idnr) + Utility.SizeOf(Me.anzahl) + Utility.SizeOf(Me.lgtype) + Utility.SizeOf(Me.folge)
        End Function
#End Region

#Region " Mutators "
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(SizeOf())
            Dim obj As Byte() = Nothing
            Try
                ' Each field is serialized separately and appended in the same order that
                ' Deserialize reads.
                stream.WriteBytes(Utility.Serialize(Me.lage))
                stream.WriteBytes(Utility.Serialize(Me.idnr))
                stream.WriteBytes(Utility.Serialize(Me.anzahl))
                stream.WriteBytes(Utility.Serialize(Me.lgtype))
                stream.WriteBytes(Utility.Serialize(Me.folge))
                ' Captured before the Finally closes the stream. If a write throws, the exception
                ' propagates instead of Nothing being returned.
                obj = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return obj
        End Function
#End Region
#End Region

#Region "Properties"
        Private m_lage As Int16
        Public Property lage() As Int16
            Get
                Return m_lage
            End Get

            Set(ByVal value As Int16)
                m_lage = value
            End Set
        End Property

        Private m_idnr As Int16
        Public Property idnr() As Int16
            Get
                Return m_idnr
            End Get

            Set(ByVal value As Int16)
                m_idnr = value
            End Set
        End Property

        Private m_anzahl As Int16
        Public Property anzahl() As Int16
            Get
                Return m_anzahl
            End Get

            Set(ByVal value As Int16)
                m_anzahl = value
            End Set
        End Property

        Private m_lgtype As Int16
        Public Property lgtype() As Int16
            Get
                Return m_lgtype
            End Get

            Set(ByVal value As Int16)
                m_lgtype = value
            End Set
        End Property

        Private m_folge As Int16
        Public Property folge() As Int16
            Get
                Return m_folge
            End Get

            Set(ByVal value As Int16)
                m_folge = value
            End Set
        End Property
#End Region


    End Class
End Namespace
