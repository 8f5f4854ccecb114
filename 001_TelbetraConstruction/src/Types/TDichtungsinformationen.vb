Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [Dichtungsinfo_Obj].
''' </summary>
Public NotInheritable Class TDichtungsinformationen
    Implements ISimpleCloneable(Of TDichtungsinformationen), ITransformable

    ''' <summary>
    ''' Ein Kurzkenzeichen.
    ''' </summary>
    Private m_sKurzBez As FixedString = New FixedString(11)

    ''' <summary>
    ''' Enthält die Langbezeichnung.
    ''' </summary>
    Private m_sBez As FixedString = New FixedString(30)

    ''' <summary>
    ''' Lgfaktor
    ''' </summary>
    Private m_eLgfaktor As Single

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="TDichtungsinformationen" />-Klasse.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="TDichtungsinformationen" />-Klasse.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' Ein Kurzkenzeichen.
    ''' </summary>
    Public Property sKurzBez As FixedString
        Get
            Return m_sKurzBez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            ' The field is always rebuilt at its current width. sKurzBez stays 11 wide and sBez 30
            ' wide, whatever width the assigned value has.
            m_sKurzBez = New FixedString(m_sKurzBez.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Enthält die Langbezeichnung.
    ''' </summary>
    Public Property sBez As FixedString
        Get
            Return m_sBez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sBez = New FixedString(m_sBez.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Lgfaktor
    ''' </summary>
    Public Property eLgfaktor As Single
        Get
            Return m_eLgfaktor
        End Get
        Set(value As Single)
            m_eLgfaktor = value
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
            ' Fields are read in the order Serialize writes them: sKurzBez, sBez, eLgfaktor. The
            ' FixedString values are assigned through the setters, so their widths stay fixed.
            Utility.Deserialize(stream, Me.sKurzBez)
            Utility.Deserialize(stream, Me.sBez)
            Utility.Deserialize(stream, Me.eLgfaktor)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As TDichtungsinformationen Implements ISimpleCloneable(Of TDichtungsinformationen).Clone
        ' The setters wrap the cloned FixedString in another new FixedString of the same width, so
        ' the copy never holds this record's string objects.
        Return New TDichtungsinformationen With {
            .sKurzBez = Me.sKurzBez.Clone,
            .sBez = Me.sBez.Clone,
            .eLgfaktor = Me.eLgfaktor}
    End Function

    ''' <summary>
    ''' Berechnet den Speicherplatzbedarf der zu übertragenden Objektdaten.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' The sum must cover exactly the three fields written by Serialize, because Serialize
        ' sizes its stream from it.
        Return 0 + Utility.SizeOf(Me.sKurzBez) _
            + Utility.SizeOf(Me.sBez) _
            + Utility.SizeOf(Me.eLgfaktor)
    End Function

    ''' <summary>
    ''' Überträgt die Objektdaten in ein byte()-Array.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
        Dim serializedData As Byte() = Nothing

        Try
            ' The write order must match the read order in Deserialize.
            stream.WriteBytes(Utility.Serialize(Me.sKurzBez))
            stream.WriteBytes(Utility.Serialize(Me.sBez))
            stream.WriteBytes(Utility.Serialize(Me.eLgfaktor))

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
