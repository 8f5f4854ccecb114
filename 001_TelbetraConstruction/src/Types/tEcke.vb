Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [tEcke].
''' </summary>
Public NotInheritable Class tEcke
    Implements ISimpleCloneable(Of tEcke), ITransformable

    ''' <summary>
    ''' x-Koordinate
    ''' </summary>
    Private m_x As Single

    ''' <summary>
    ''' y-Koordinate
    ''' </summary>
    Private m_y As Single

    ''' <summary>
    ''' Anzahl [Bangle]
    ''' </summary>
    Private m_anz As Int16

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="tEcke" />-Klasse.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="tEcke" />-Klasse.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        ' The fields are taken from bytes written by Serialize. The layout is x, y, anz.
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' x-Koordinate
    ''' </summary>
    Public Property x As Single
        Get
            Return m_x
        End Get
        Set(value As Single)
            m_x = value
        End Set
    End Property

    ''' <summary>
    ''' y-Koordinate
    ''' </summary>
    Public Property y As Single
        Get
            Return m_y
        End Get
        Set(value As Single)
            m_y = value
        End Set
    End Property

    ''' <summary>
    ''' Anzahl [Bangle]
    ''' </summary>
    Public Property anz As Short
        Get
            Return m_anz
        End Get
        Set(value As Short)
            m_anz = value
        End Set
    End Property

    ''' <summary>
    ''' Version der Serialisierung.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Version der Serialisierung.
    ''' </summary>
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Überträgt die beinhalteten Daten in dieses Objekt.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
        Try
            ' Fields are read in the order Serialize writes them. Changing the order on one side
            ' only shifts later values: y would get the bytes of x.
            Utility.Deserialize(stream, Me.x)
            Utility.Deserialize(stream, Me.y)
            Utility.Deserialize(stream, Me.anz)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As tEcke Implements ISimpleCloneable(Of tEcke).Clone
        ' All three fields are value types, so the copy shares nothing with the source.
        Return New tEcke With {
            .x = Me.x,
            .y = Me.y,
            .anz = Me.anz}
    End Function

    ''' <summary>
    ''' Berechnet den Speicherplatzbedarf der zu übertragenden Objektdaten.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' The sum must cover the same three fields that Serialize writes, because Serialize sizes
        ' its stream from it.
        Return 0 + Utility.SizeOf(Me.x) _
            + Utility.SizeOf(Me.y) _
            + Utility.SizeOf(Me.anz)
    End Function

    ''' <summary>
    ''' Überträgt die Objektdaten in ein byte()-Array.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
        Dim serializedData As Byte() = Nothing

        Try
            ' The write order x, y, anz must match the read order in Deserialize.
            stream.WriteBytes(Utility.Serialize(Me.x))
            stream.WriteBytes(Utility.Serialize(Me.y))
            stream.WriteBytes(Utility.Serialize(Me.anz))

            serializedData = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return serializedData
    End Function
End Class
End Namespace
