Namespace Types

    ''' <summary>
    ''' Parameterbeschreibung beim Umlesen der Bedienung.
    ''' </summary>
    ''' <version>Version 1.49.2850.xxxx</version>
    Public NotInheritable Class UmLesenBedienSystem
        Implements ISimpleCloneable(Of UmLesenBedienSystem)
        Implements ITransformable

        ' Deklarationen vorsehen.
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Every element of the fixed-length arrays is filled before the record is used: tBedienung
        ''' holds 15 entries (upper bound 14) and sFrei1 holds 12 (upper bound 11).
        ''' </summary>
        Public Sub New()
            Utility.Initialize(sFrei1)
            Utility.Initialize(tBedienung)
        End Sub

        ''' <summary>
        ''' Like New(), this runs Utility.Initialize over both arrays before Deserialize fills them.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.New()
            Deserialize(transformation)
        End Sub

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                ' This stays 1 as long as the field layout below is unchanged.
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Kopiert Instanzdaten aus der übergebenen Instanz in diese hinein.
        ''' </summary>
        ''' <param name="transformation">
        ''' Quell-Bytefeld, aus dem die Instanzdaten rekonstruiert werden.
        ''' </param>
        ''' <exception cref="ArgumentNullException">transformation ist Nothing.</exception>
        ''' <exception cref="ArgumentException">transformation enthält keine richtige Transformation.</exception>
        ''' <remarks>Rekonstruieren die Instanzdaten aus dem Bytefeld.</remarks>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            ' Fields are read back in exactly the order Serialize writes them and SizeOf counts
            ' them. Reordering, adding or removing a field in only one of the three places shifts
            ' every later field in the byte record.
            Dim serialization As New Framework.IO.ArchiveStream(transformation)
            ' A read that fails part way leaves the fields read so far already replaced, so the
            ' instance then holds a mix of old and new data.
            Try
                Utility.Deserialize(serialization, sSchluessel)
                Utility.Deserialize(serialization, sBez)
                Utility.Deserialize(serialization, sSkizze)
                Utility.Deserialize(serialization, sSkizzenbreite)
                Utility.Deserialize(serialization, sSkizzenhoehe)
                Utility.Deserialize(serialization, sVerstaerkungskuerzung)
                Utility.Deserialize(serialization, sBeidseitigeKuerzung)
                Utility.Deserialize(serialization, sFrei1)
                Utility.Deserialize(serialization, tBedienung)
            Finally
                ' This runs even when a read throws, so the stream is closed before the exception
                ' leaves this method.
                serialization.Flush()
                serialization.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Erzeugt eine neue Instanz dieser Klasse, die über dieselbe Dateninhalte wie
        ''' diese Instanz verfügt.
        ''' </summary>
        ''' <returns>Neue Instanz.</returns>
        ''' <remarks>Klont die Instanz.</remarks>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Function Clone() As UmLesenBedienSystem Implements ISimpleCloneable(Of UmLesenBedienSystem).Clone

            Dim result As New UmLesenBedienSystem

            ' The fixed-size fields are cloned, so the copy does not share them with this
            ' instance.
            result.sSchluessel = sSchluessel.Clone
            result.sBez = sBez.Clone
            result.sSkizze = sSkizze.Clone
            result.sSkizzenbreite = sSkizzenbreite.Clone
            result.sSkizzenhoehe = sSkizzenhoehe.Clone
            result.sVerstaerkungskuerzung = sVerstaerkungskuerzung.Clone
            result.sBeidseitigeKuerzung = sBeidseitigeKuerzung.Clone
            ' This clones into the array the new instance already owns. Both arrays were allocated
            ' with the same bound, so the lengths always match.
            Utility.Clone(Me.sFrei1, result.sFrei1)

            ' tBedienung is filled through Utility.Clone into the 15-element array created by the
            ' new instance's constructor.
            Utility.Clone(Me.tBedienung, result.tBedienung)

            Return result
        End Function

        ''' <summary>
        ''' Liefert die Anzahl der Bytes, die diese Instanz serialisiert belegt.
        ''' </summary>
        ''' <returns>Serialisierungsgröße.</returns>
        ''' <remarks>Berechnet die Größe der Daten zur Serialisierung der Instanz.</remarks>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' This must list the same fields in the same order as Serialize and Deserialize.
            Return 0 _
                 + Utility.SizeOf(sSchluessel) _
                 + Utility.SizeOf(sBez) _
                 + Utility.SizeOf(sSkizze) _
                 + Utility.SizeOf(sSkizzenbreite) _
                 + Utility.SizeOf(sSkizzenhoehe) _
                 + Utility.SizeOf(sVerstaerkungskuerzung) _
                 + Utility.SizeOf(sBeidseitigeKuerzung) _
                 + Utility.SizeOf(sFrei1) _
                 + Utility.SizeOf(tBedienung)
        End Function

        ''' <summary>
        ''' Überträgt die Daten dieser Instanz nach archivSream().
        ''' </summary>
        ''' <returns>Datensatz mit Instanzdaten.</returns>
        ''' <remarks>Serialisiert die Instanz in das Bytefeld.</remarks>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' The stream is created with the size from SizeOf, so SizeOf has to name the same
            ' fields as the writes below.
            Dim serialization As New Framework.IO.ArchiveStream(Me.SizeOf())
            Dim transformation As Byte() = Nothing
            Try

                serialization.WriteBytes(Utility.Serialize(sSchluessel))
                serialization.WriteBytes(Utility.Serialize(sBez))
                serialization.WriteBytes(Utility.Serialize(sSkizze))
                serialization.WriteBytes(Utility.Serialize(sSkizzenbreite))
                serialization.WriteBytes(Utility.Serialize(sSkizzenhoehe))
                serialization.WriteBytes(Utility.Serialize(sVerstaerkungskuerzung))
                serialization.WriteBytes(Utility.Serialize(sBeidseitigeKuerzung))
                serialization.WriteBytes(Utility.Serialize(sFrei1))
                serialization.WriteBytes(Utility.Serialize(tBedienung))

                ' The bytes are taken inside Try, before Finally closes the stream.
                transformation = serialization.ToArray

            Finally

                serialization.Flush()
                serialization.Close()
            End Try

            Return transformation
        End Function

#Region "icEBedienSystem"

        ''' <summary>
        ''' Schlüssel des Bediensystems
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sSchluessel As Byte24
            Get
                Return m_sSchluessel
            End Get
            Set(value As Byte24)
                ' Nothing is rejected because Clone, SizeOf and Serialize use the field without a
                ' check.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSchluessel = value
            End Set
        End Property
        Private m_sSchluessel As Byte24 = New Byte24

        ''' <summary>
        ''' Bezeichnung des Bediensystems
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sBez As Byte30
            Get
                Return m_sBez
            End Get
            Set(value As Byte30)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property
        Private m_sBez As Byte30 = New Byte30

        ''' <summary>
        ''' Skizze für die Wandkasten Grenzmaße
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sSkizze As Byte8S
            Get
                Return m_sSkizze
            End Get
            Set(value As Byte8S)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSkizze = value
            End Set
        End Property
        Private m_sSkizze As Byte8S = New Byte8S

        ''' <summary>
        ''' Skizzen Breite für die Skizze, mm * faktor
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sSkizzenbreite As Byte5
            Get
                Return m_sSkizzenbreite
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSkizzenbreite = value
            End Set
        End Property
        Private m_sSkizzenbreite As Byte5 = New Byte5

        ''' <summary>
        ''' Skizzen Höhe for the skizze, mm * faktor
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sSkizzenhoehe As Byte5
            Get
                Return m_sSkizzenhoehe
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSkizzenhoehe = value
            End Set
        End Property
        Private m_sSkizzenhoehe As Byte5 = New Byte5

        ''' <summary>
        ''' Verstaerkungskuerzung
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sVerstaerkungskuerzung As Byte5
            Get
                Return m_sVerstaerkungskuerzung
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sVerstaerkungskuerzung = value
            End Set
        End Property
        Private m_sVerstaerkungskuerzung As Byte5 = New Byte5

        ''' <summary>
        ''' Doppelseitige Kürzung
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sBeidseitigeKuerzung As Byte1
            Get
                Return m_sBeidseitigeKuerzung
            End Get
            Set(value As Byte1)
                m_sBeidseitigeKuerzung = value
            End Set
        End Property
        Private m_sBeidseitigeKuerzung As Byte1 = New Byte1

        ''' <summary>
        ''' Frei für spaetere Nutzung
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sFrei1 As Byte1()
            Get
                ' The live array is returned, so changing an element through it changes this
                ' record.
                Return m_sFrei1
            End Get
            Set(value As Byte1())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sFrei1.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' The elements are copied into the existing 12-element array instead of keeping
                ' the caller's array, so the record length never changes. A Nothing array or one
                ' of any other length throws before anything is copied.
                Array.Copy(value, m_sFrei1, value.Length)
            End Set
        End Property
        Private m_sFrei1 As Byte1() = New Byte1(11) {}

        ''' <summary>
        ''' Bedienung
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property tBedienung As UmLesenBedienung()
            Get
                Return m_tBedienung
            End Get
            Set(value As UmLesenBedienung())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_tBedienung.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Elements are copied into the existing 15-entry array. The caller's array is not
                ' kept, and its length must be exactly 15.
                Array.Copy(value, m_tBedienung, value.Length)
            End Set
        End Property
        Private m_tBedienung As UmLesenBedienung() = New UmLesenBedienung(14) {}

#End Region

    End Class

End Namespace
