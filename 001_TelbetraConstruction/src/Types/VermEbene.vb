' Describes one locking or corner-reinforcement level: left and right element numbers, per-side
' division and movability flags stored as Char, a count of assigned parts and an index for the
' lower point lock. Clone copies the eight properties one by one. SizeOf, Serialize and
' Deserialize walk the same eight properties in one fixed order: lugr, rogr, teilunglu, teilungro,
' bewegbarlu, bewegbarro, anzahl, uptr. That order is the byte layout, so swapping lugr and rogr
' in only one method makes the other side load rogr's value into lugr.
Namespace Types

    ''' <summary>
    ''' Datenstruktur der Verriegelung/Eckversteifungsebene
    ''' </summary>
    Public NotInheritable Class VermEbene
        Implements ISimpleCloneable(Of VermEbene), ITransformable

        ''' <summary>
        ''' linkes Element
        ''' </summary>
        Public Property lugr As Short

        ''' <summary>
        ''' rechtes Element
        ''' </summary>
        Public Property rogr As Short

        ''' <summary>
        ''' Teilung am linken Element
        ''' </summary>
        Public Property teilunglu As Char

        ''' <summary>
        ''' Teilung am rechten Element
        ''' </summary>
        Public Property teilungro As Char

        ''' <summary>
        ''' Ist links mehr als ein Elemnt bewegbar?
        ''' </summary>
        Public Property bewegbarlu As Char

        ''' <summary>
        ''' Ist rechts mehr als ein Elemnt bewegbar?
        ''' </summary>
        Public Property bewegbarro As Char

        ''' <summary>
        ''' Anzahl der zugeordneten Konstruktionsteile 
        ''' </summary>
        Public Property anzahl As Short

        ''' <summary>
        ''' Zeiger auf die Untere Punktverriegelng
        ''' </summary>
        Public Property uptr As Short


        Public Sub New()

        End Sub

        ''' <summary>
        ''' The properties keep their defaults until Deserialize overwrites them from the byte
        ''' array.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub


#Region "Serialization"
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Version of VermEbene
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the properties back strictly in write order. Char and Short entries are
        ''' interleaved, so each call must take exactly what the matching Serialize call produced.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ams As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ams, lugr)
                Utility.Deserialize(ams, rogr)
                Utility.Deserialize(ams, teilunglu)
                Utility.Deserialize(ams, teilungro)
                Utility.Deserialize(ams, bewegbarlu)
                Utility.Deserialize(ams, bewegbarro)
                Utility.Deserialize(ams, anzahl)
                Utility.Deserialize(ams, uptr)
            Finally
                ams.Flush()
                ams.Close()
            End Try
        End Sub

        Public Function Clone() As VermEbene Implements ISimpleCloneable(Of VermEbene).Clone
            Dim t As New VermEbene
            t.lugr = lugr
            t.rogr = rogr
            t.teilunglu = teilunglu
            t.teilungro = teilungro
            t.bewegbarlu = bewegbarlu
            t.bewegbarro = bewegbarro
            t.anzahl = anzahl
            t.uptr = uptr
            Return t
        End Function

        ''' <summary>
        ''' The sum must count the same eight properties that Serialize writes, because Serialize
        ''' uses it as the stream size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(lugr)
            size += Utility.SizeOf(rogr)
            size += Utility.SizeOf(teilunglu)
            size += Utility.SizeOf(teilungro)
            size += Utility.SizeOf(bewegbarlu)
            size += Utility.SizeOf(bewegbarro)
            size += Utility.SizeOf(anzahl)
            size += Utility.SizeOf(uptr)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ams As New Framework.IO.ArchiveStream(SizeOf)
            Dim s() As Byte = Nothing
            Try
                ' Writes each property's bytes in layout order, and the finished array is taken
                ' before the stream is closed.
                ams.WriteBytes(Utility.Serialize(lugr))
                ams.WriteBytes(Utility.Serialize(rogr))
                ams.WriteBytes(Utility.Serialize(teilunglu))
                ams.WriteBytes(Utility.Serialize(teilungro))
                ams.WriteBytes(Utility.Serialize(bewegbarlu))
                ams.WriteBytes(Utility.Serialize(bewegbarro))
                ams.WriteBytes(Utility.Serialize(anzahl))
                ams.WriteBytes(Utility.Serialize(uptr))
                s = ams.ToArray
            Finally
                ' Flush and Close run even when a write throws, so the stream is not left open.
                ' The exception then leaves the method without returning s.
                ams.Flush()
                ams.Close()
            End Try
            Return s
        End Function
#End Region
    End Class

End Namespace
