Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [Teckseite_Obj].
''' </summary>
Public NotInheritable Class Teckseite
    Implements ISimpleCloneable(Of Teckseite), ITransformable

    ''' <summary>
    ''' Enthaelt den Zeiger auf den ecke-Datensatz
    ''' </summary>
    Private m_enr As Int16

    ''' <summary>
    ''' Enhaelt den Zeiger auf die Sichtbearbeitung
    ''' </summary>
    Private m_snr As Int16

    ''' <summary>
    ''' Vorschriftenbearbeitung in diesem Sichtbereich
    ''' </summary>
    Private m_vb As Char

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="Teckseite" />-Klasse.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="Teckseite" />-Klasse.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        ' The fields are taken from bytes written by Serialize. The layout is enr, snr, vb.
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' Enthaelt den Zeiger auf den ecke-Datensatz
    ''' </summary>
    Public Property enr As Short
        Get
            Return m_enr
        End Get
        Set(value As Short)
            m_enr = value
        End Set
    End Property

    ''' <summary>
    ''' Enhaelt den Zeiger auf die Sichtbearbeitung
    ''' </summary>
    Public Property snr As Short
        Get
            Return m_snr
        End Get
        Set(value As Short)
            m_snr = value
        End Set
    End Property

    ''' <summary>
    ''' Vorschriftenbearbeitung in diesem Sichtbereich
    ''' </summary>
    Public Property vb As Char
        Get
            Return m_vb
        End Get
        Set(value As Char)
            m_vb = value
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
            ' Fields are read in the order Serialize writes them. Swapping enr and snr on one side
            ' only would silently exchange the two pointers.
            Utility.Deserialize(stream, Me.enr)
            Utility.Deserialize(stream, Me.snr)
            Utility.Deserialize(stream, Me.vb)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As Teckseite Implements ISimpleCloneable(Of Teckseite).Clone
        ' All fields are value types, so the copy shares nothing with the source.
        Return New Teckseite With {
            .enr = Me.enr,
            .snr = Me.snr,
            .vb = Me.vb}
    End Function

    ''' <summary>
    ''' Berechnet den Speicherplatzbedarf der zu übertragenden Objektdaten.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' The sum must cover exactly the fields that Serialize writes, because Serialize sizes its
        ' stream from this value.
        Return 0 + Utility.SizeOf(Me.enr) _
            + Utility.SizeOf(Me.snr) _
            + Utility.SizeOf(Me.vb)
    End Function

    ''' <summary>
    ''' Überträgt die Objektdaten in ein byte()-Array.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
        Dim serializedData As Byte() = Nothing

        Try
            ' The write order enr, snr, vb must match the read order in Deserialize.
            stream.WriteBytes(Utility.Serialize(Me.enr))
            stream.WriteBytes(Utility.Serialize(Me.snr))
            stream.WriteBytes(Utility.Serialize(Me.vb))

            serializedData = stream.ToArray
        Finally
            ' The stream is closed even if a write throws. The exception still reaches the caller.
            stream.Flush()
            stream.Close()
        End Try

        Return serializedData
    End Function
End Class
End Namespace
