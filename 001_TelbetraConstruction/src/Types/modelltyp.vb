Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Repräsentiert einen Modelltyp.
    ''' </summary>
    Public NotInheritable Class Modelltyp
        Implements ISimpleCloneable(Of Modelltyp)
        Implements ITransformable

        'Grundwerte
        '----------
        Private Const s_Version As Integer = 1
        ''' <summary>
        ''' Model type record: iPreisnummer, iBezugsseite and a nested ModellOnlinedaten, serialized
        ''' in that order.
        ''' </summary>
        Private m_iPreisnummer As Short
        Private m_iBezugsseite As Short
        ''' <summary>
        ''' tOnline is never Nothing: it is created here and the setter rejects Nothing.
        ''' </summary>
        Private m_tOnline As New ModellOnlinedaten

#Region " Public Properties "

        Public Property iPreisnummer() As Short
            Get
                Return m_iPreisnummer
            End Get
            Set(ByVal value As Short)
                m_iPreisnummer = value
            End Set
        End Property

        Public Property iBezugsseite() As Short
            Get
                Return m_iBezugsseite
            End Get
            Set(ByVal value As Short)
                m_iBezugsseite = value
            End Set
        End Property

        Public Property tOnline() As ModellOnlinedaten
            Get
                Return m_tOnline
            End Get
            Set(ByVal value As ModellOnlinedaten)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' Keeps the passed reference, so the caller and this record then share the same
                ' ModellOnlinedaten until one of them replaces it.
                m_tOnline = value
            End Set
        End Property

#End Region


#Region " Constructors "

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Erzeugt einen Modelltyp aus Rohdaten.
        ''' </summary>
        ''' <param name="transformation">Beinhaltet die Serialisierung eines <see cref="Modelltyp">Modelltypen</see>.</param>
        ''' <remarks>
        ''' Vorraussetzung für die Deserialisierung ist, daß zu diesem Zeitpunkt alle serialisierten Daten korrekt gelesen werden können.
        ''' </remarks>
        Public Sub New(ByVal transformation As Byte())
            ' m_tOnline already exists from its field initializer, so Deserialize can read the
            ' nested record into it.
            Deserialize(transformation)
        End Sub

#End Region

#Region " ITransformable Interface "

        ''' <summary>
        ''' Ermittelt eine Versionierung. Folgeversionen müssen eine höhere Nummer besitzen.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisiert einen Datensatz und liest mögliche Versionen.
        ''' </summary>
        ''' <param name="transformation">Beinhaltet die serialisierten Daten.</param>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim reader As New ArchiveStream(transformation)
            Try
                ' The two Shorts come before the nested record. This order must match Serialize
                ' and SizeOf.
                Utility.Deserialize(Of Short)(reader, iPreisnummer)
                Utility.Deserialize(Of Short)(reader, iBezugsseite)
                Utility.Deserialize(reader, tOnline)

            Finally
                reader.Flush()
                reader.Close()
            End Try
        End Sub

#End Region

#Region " ISimpleCloneable Interface "

        ''' <summary>
        ''' Erzeugt ein Duplikat des Objekts.
        ''' </summary>
        ''' <returns>Duplikat des Objekts.</returns>
        Public Function Clone() As Modelltyp Implements ISimpleCloneable(Of Modelltyp).Clone
            Dim result As New Modelltyp

            result.iPreisnummer = iPreisnummer
            result.iBezugsseite = iBezugsseite
            ' ModellOnlinedaten.Clone copies its arrays, so the copy and the original do not share
            ' online data.
            result.tOnline = tOnline.Clone()

            Return result
        End Function

#End Region

#Region " Other Public Methods "

        ''' <summary>
        ''' Ermittelt die benötigte Größe zur Serialisierung des Objekts.
        ''' </summary>
        ''' <returns>Serialisierte Größe.</returns>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim objectSize As Integer = 0

            objectSize += Utility.SizeOf(Of Short)(iPreisnummer)
            objectSize += Utility.SizeOf(Of Short)(iBezugsseite)
            ' Includes the full size of the nested record. With the two Shorts, the total is the
            ' record's size plus two Shorts.
            objectSize += Utility.SizeOf(tOnline)

            Return objectSize
        End Function

        ''' <summary>
        ''' Serialisiert den Modelltypen in einen Datenstrom von Bytes.
        ''' </summary>
        ''' <returns>Serialisierte Daten.</returns>
        ''' <exception cref="System.IO.IOException">Gibt es Probleme mit dem Datenstrom.</exception>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim writer As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                writer.WriteBytes(Utility.Serialize(Of Short)(iPreisnummer))
                writer.WriteBytes(Utility.Serialize(Of Short)(iBezugsseite))
                ' The nested record's bytes follow the two Shorts directly.
                writer.WriteBytes(Utility.Serialize(tOnline))
                result = writer.ToArray()
            Finally
                writer.Flush()
                writer.Close()
            End Try
            Return result
        End Function

#End Region

    End Class

End Namespace
