Namespace Types
    ''' <summary>
    ''' Exportgerät Kasten Grenzmasse
    ''' </summary>
    ''' <version>Version 1.49.2850.xxxx</version>
    Public NotInheritable Class UmLesenKastenGrenzmasse
        Implements ISimpleCloneable(Of UmLesenKastenGrenzmasse)
        Implements ITransformable

        ' Deklarationen vorsehen.
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Every element of all four fixed-length arrays is filled before use: sPanzerSystem,
        ''' sPanzer and sZulHoehe hold 30 entries each (upper bound 29), and sFrei holds 6.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(sPanzerSystem)
            Utility.Initialize(sPanzer)
            Utility.Initialize(sZulHoehe)
            Utility.Initialize(sFrei)
        End Sub

        ''' <summary>
        ''' Like New(), this runs Utility.Initialize over all four arrays before Deserialize fills them.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.New()
            Deserialize(transformation)
        End Sub

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                ' This stays 1 while the field layout below is unchanged.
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
            ' them. The three 30-entry arrays sit between sZulFlaeche and sFrei, so moving any
            ' field shifts everything after it.
            Dim serialization As New Framework.IO.ArchiveStream(transformation)
            ' A failed read leaves the fields read before it already replaced; the instance is not
            ' restored.
            Try
                Utility.Deserialize(serialization, sSchluessel)
                Utility.Deserialize(serialization, sZulBreite)
                Utility.Deserialize(serialization, sZulFlaeche)
                Utility.Deserialize(serialization, sPanzerSystem)
                Utility.Deserialize(serialization, sPanzer)
                Utility.Deserialize(serialization, sZulHoehe)
                Utility.Deserialize(serialization, sFrei)
            Finally
                ' This runs even when a read throws, so the stream is always closed before the
                ' exception propagates.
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
        Public Function Clone() As UmLesenKastenGrenzmasse Implements ISimpleCloneable(Of UmLesenKastenGrenzmasse).Clone

            Dim result As New UmLesenKastenGrenzmasse

            result.sSchluessel = sSchluessel.Clone
            result.sZulBreite = sZulBreite.Clone
            result.sZulFlaeche = sZulFlaeche.Clone

            ' The three 30-entry arrays are filled through Utility.Clone into the arrays the new
            ' instance already owns.
            Utility.Clone(Me.sPanzerSystem, result.sPanzerSystem)
            Utility.Clone(Me.sPanzer, result.sPanzer)
            Utility.Clone(Me.sZulHoehe, result.sZulHoehe)
            ' Both sFrei arrays were allocated with upper bound 5, so the 6-element copy always
            ' fits.
            Utility.Clone(Me.sFrei, result.sFrei)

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
                 + Utility.SizeOf(sZulBreite) _
                 + Utility.SizeOf(sZulFlaeche) _
                 + Utility.SizeOf(sPanzerSystem) _
                 + Utility.SizeOf(sPanzer) _
                 + Utility.SizeOf(sZulHoehe) _
                 + Utility.SizeOf(sFrei)

        End Function

        ''' <summary>
        ''' Überträgt die Daten dieser Instanz nach archivSream().
        ''' </summary>
        ''' <returns>Datensatz mit Instanzdaten.</returns>
        ''' <remarks>Serialisiert die Instanz in das Bytefeld.</remarks>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' The stream is created with the SizeOf result, so SizeOf has to count the same fields
            ' that are written below.
            Dim serialization As New Framework.IO.ArchiveStream(Me.SizeOf())
            Dim transformation As Byte() = Nothing
            Try

                serialization.WriteBytes(Utility.Serialize(sSchluessel))
                serialization.WriteBytes(Utility.Serialize(sZulBreite))
                serialization.WriteBytes(Utility.Serialize(sZulFlaeche))
                serialization.WriteBytes(Utility.Serialize(sPanzerSystem))
                serialization.WriteBytes(Utility.Serialize(sPanzer))
                serialization.WriteBytes(Utility.Serialize(sZulHoehe))
                serialization.WriteBytes(Utility.Serialize(sFrei))

                ' The bytes are taken inside Try, before Finally closes the stream.
                transformation = serialization.ToArray

            Finally
                serialization.Flush()
                serialization.Close()
            End Try

            Return transformation
        End Function

#Region "icEkastenGrenz"

        ''' <summary>
        ''' Schlüssel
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
        ''' Zulässige Breite, mm
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sZulBreite As Byte5
            Get
                Return m_sZulBreite
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sZulBreite = value
            End Set
        End Property
        Private m_sZulBreite As Byte5 = New Byte5

        ''' <summary>
        ''' zulässige grosse Fläche. 2 Längs und eine Quer, m²
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sZulFlaeche As Byte5
            Get
                Return m_sZulFlaeche
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sZulFlaeche = value
            End Set
        End Property
        Private m_sZulFlaeche As Byte5 = New Byte5

        ''' <summary>
        ''' Panzersystem
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sPanzerSystem As Byte11()
            Get
                Return m_sPanzerSystem
            End Get
            Set(value As Byte11())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sPanzerSystem.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' The elements are copied into the existing 30-entry array and the caller's array
                ' is not kept, so the length must be exactly 30. The same rule holds for sPanzer
                ' and sZulHoehe.
                Array.Copy(value, m_sPanzerSystem, value.Length)
            End Set
        End Property
        Private m_sPanzerSystem As Byte11() = New Byte11(29) {}

        ''' <summary>
        ''' Panzer
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sPanzer As Byte11()
            Get
                Return m_sPanzer
            End Get
            Set(value As Byte11())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sPanzer.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sPanzer, value.Length)
            End Set
        End Property
        Private m_sPanzer As Byte11() = New Byte11(29) {}

        ''' <summary>
        ''' Zulässige höhe
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sZulHoehe As Byte5()
            Get
                Return m_sZulHoehe
            End Get
            Set(value As Byte5())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sZulHoehe.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sZulHoehe, value.Length)
            End Set
        End Property
        Private m_sZulHoehe As Byte5() = New Byte5(29) {}

        ''' <summary>
        ''' Frei für spaetere Nutzung
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sFrei As Byte1()
            Get
                ' The live array is returned, so an element changed through it changes this
                ' record.
                Return m_sFrei
            End Get
            Set(value As Byte1())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sFrei.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sFrei, value.Length)
            End Set
        End Property
        Private m_sFrei As Byte1() = New Byte1(5) {}

#End Region

    End Class

End Namespace
