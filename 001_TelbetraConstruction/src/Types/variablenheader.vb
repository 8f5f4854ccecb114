' Describes a header for a block of user-door elements: a memory address, the element count, the
' element length and the index of the next element in a singly linked list. It is cloned property
' by property and converted to and from bytes with ArchiveStream. SizeOf, Serialize and
' Deserialize all handle adr, anzahl, lgtyp and zeiger in this order, so that sequence is the byte
' layout.
Namespace Types
    ''' <summary>
    ''' Variablenheader
    ''' </summary>
    Public NotInheritable Class variablenheader
        Implements ISimpleCloneable(Of variablenheader), ITransformable

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The values stay at 0 until Deserialize fills them from the bytes in layout order.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' Adresse im Speicher
        ''' </summary>
        Public Property adr As Integer

        ''' <summary>
        ''' Anzahl der vorhanden Elemente (User Door)
        ''' </summary>
        Public Property anzahl As Short

        ''' <summary>
        ''' Länge der einzelnen Elemente (User Door)
        ''' </summary>
        Public Property lgtyp As Short

        ''' <summary>
        ''' Zeiger auf nächstes Element der einfach verketteten Liste (User Door)
        ''' </summary>
        Public Property zeiger As Short

#Region "Serialization"
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Version of variablenheader
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ams As New Framework.IO.ArchiveStream(transformation)
            Try
                ' The order must match Serialize, because Deserialize tells the values apart only
                ' by their order; adr is the only Integer and comes first.
                Utility.Deserialize(ams, adr)
                Utility.Deserialize(ams, anzahl)
                Utility.Deserialize(ams, lgtyp)
                Utility.Deserialize(ams, zeiger)
            Finally
                ams.Flush()
                ams.Close()
            End Try
        End Sub

        Public Function Clone() As variablenheader Implements ISimpleCloneable(Of variablenheader).Clone
            Dim t As New variablenheader
            t.adr = adr
            t.anzahl = anzahl
            t.lgtyp = lgtyp
            t.zeiger = zeiger
            Return t
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(adr)
            size += Utility.SizeOf(anzahl)
            size += Utility.SizeOf(lgtyp)
            size += Utility.SizeOf(zeiger)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is sized by SizeOf, the sum of the four per-property sizes, before
            ' anything is written.
            Dim ams As New Framework.IO.ArchiveStream(SizeOf)
            Dim s() As Byte = Nothing
            Try
                ams.WriteBytes(Utility.Serialize(adr))
                ams.WriteBytes(Utility.Serialize(anzahl))
                ams.WriteBytes(Utility.Serialize(lgtyp))
                ams.WriteBytes(Utility.Serialize(zeiger))
                s = ams.ToArray
            Finally
                ams.Flush()
                ' Close in Finally releases the stream on every path, and s was already taken from
                ' the stream before this point.
                ams.Close()
            End Try
            Return s
        End Function
#End Region

    End Class
End Namespace
