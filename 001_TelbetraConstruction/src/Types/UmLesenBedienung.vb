Namespace Types
    ''' <summary>
    ''' Exportgerät Bedienung
    ''' </summary>
    ''' <version>Version 1.49.2850.xxxx</version>
    Public NotInheritable Class UmLesenBedienung
        Implements ISimpleCloneable(Of UmLesenBedienung)
        Implements ITransformable

        ' Deklarationen vorsehen.
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Every element of sFrei is filled before use; the array holds 16 entries (upper bound
        ''' 15).
        ''' </summary>
        Public Sub New()
            Utility.Initialize(sFrei)
        End Sub

        ''' <summary>
        ''' Like New(), this runs Utility.Initialize over sFrei before Deserialize fills it.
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
            ' them. Moving, adding or removing a field in only one place shifts all later fields
            ' in the byte record.
            Dim serialization As New Framework.IO.ArchiveStream(transformation)
            ' If a read fails part way, the fields read before it have already been replaced; the
            ' instance is not restored.
            Try
                Utility.Deserialize(serialization, sKbez)
                Utility.Deserialize(serialization, sBez)
                Utility.Deserialize(serialization, sZulBreite)
                Utility.Deserialize(serialization, sZulHoehe)
                Utility.Deserialize(serialization, sZulFlaeche)
                Utility.Deserialize(serialization, sZulGewicht)
                Utility.Deserialize(serialization, sBedienKz)
                Utility.Deserialize(serialization, sBermodusAuswerten)
                Utility.Deserialize(serialization, sArtikelDa)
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
        Public Function Clone() As UmLesenBedienung Implements ISimpleCloneable(Of UmLesenBedienung).Clone

            Dim result As New UmLesenBedienung

            ' The fixed-size fields are cloned, so the new instance does not share them with this
            ' one.
            result.sKbez = sKbez.Clone
            result.sBez = sBez.Clone
            result.sZulBreite = sZulBreite.Clone
            result.sZulHoehe = sZulHoehe.Clone
            result.sZulFlaeche = sZulFlaeche.Clone
            result.sZulGewicht = sZulGewicht.Clone
            result.sBedienKz = sBedienKz
            result.sBermodusAuswerten = sBermodusAuswerten
            result.sArtikelDa = sArtikelDa
            ' This copies into the 16-element array the new instance already owns. Both were
            ' allocated with the same bound, so the lengths always match.
            Array.Copy(Me.sFrei, result.sFrei, Me.sFrei.Length)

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
                 + Utility.SizeOf(sKbez) _
                 + Utility.SizeOf(sBez) _
                 + Utility.SizeOf(sZulBreite) _
                 + Utility.SizeOf(sZulHoehe) _
                 + Utility.SizeOf(sZulFlaeche) _
                 + Utility.SizeOf(sZulGewicht) _
                 + Utility.SizeOf(sBedienKz) _
                 + Utility.SizeOf(sBermodusAuswerten) _
                 + Utility.SizeOf(sArtikelDa) _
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

                serialization.WriteBytes(Utility.Serialize(sKbez))
                serialization.WriteBytes(Utility.Serialize(sBez))
                serialization.WriteBytes(Utility.Serialize(sZulBreite))
                serialization.WriteBytes(Utility.Serialize(sZulHoehe))
                serialization.WriteBytes(Utility.Serialize(sZulFlaeche))
                serialization.WriteBytes(Utility.Serialize(sZulGewicht))
                serialization.WriteBytes(Utility.Serialize(sBedienKz))
                serialization.WriteBytes(Utility.Serialize(sBermodusAuswerten))
                serialization.WriteBytes(Utility.Serialize(sArtikelDa))
                serialization.WriteBytes(Utility.Serialize(sFrei))

                ' The bytes are taken inside Try, before Finally closes the stream.
                transformation = serialization.ToArray

            Finally
                serialization.Flush()
                serialization.Close()
            End Try

            Return transformation
        End Function

#Region "icEBedienung"

        ''' <summary>
        ''' Kurzbezeichnung des Exportgeräts Bedienungs-Bestandteile
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sKbez As Byte11
            Get
                Return m_sKbez
            End Get
            Set(value As Byte11)
                ' Nothing is rejected because Clone, SizeOf and Serialize use the field without a
                ' check.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property
        Private m_sKbez As Byte11 = New Byte11

        ''' <summary>
        ''' Bezeichnung des Exportgeräts Bedienungs-Bestandteile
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
        ''' Größtes Breitenmaß zwischen 2 KBez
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
        ''' Größtes Höhenmaß zwischen 2 KBez
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sZulHoehe As Byte5
            Get
                Return m_sZulHoehe
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sZulHoehe = value
            End Set
        End Property
        Private m_sZulHoehe As Byte5 = New Byte5

        ''' <summary>
        ''' Größte Fläche zwischen 2 KBez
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
        ''' Größtes Einzelgewicht, kg
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sZulGewicht As Byte5
            Get
                Return m_sZulGewicht
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sZulGewicht = value
            End Set
        End Property
        Private m_sZulGewicht As Byte5 = New Byte5

        ''' <summary>
        ''' Bedienung erlaubt
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sBedienKz As Byte1
            Get
                Return m_sBedienKz
            End Get
            Set(value As Byte1)
                m_sBedienKz = value
            End Set
        End Property
        Private m_sBedienKz As Byte1 = New Byte1

        ''' <summary>
        ''' Bermodus auswerten: Ja=1/Nein=0
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sBermodusAuswerten As Byte1
            Get
                Return m_sBermodusAuswerten
            End Get
            Set(value As Byte1)
                m_sBermodusAuswerten = value
            End Set
        End Property
        Private m_sBermodusAuswerten As Byte1 = New Byte1

        ''' <summary>
        ''' Missingfiller Artikel da
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sArtikelDa As Byte1
            Get
                Return m_sArtikelDa
            End Get
            Set(value As Byte1)
                m_sArtikelDa = value
            End Set
        End Property
        Private m_sArtikelDa As Byte1 = New Byte1

        ''' <summary>
        ''' Frei für spaetere nutzung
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
                ' The elements are copied into the existing 16-element array and the caller's
                ' array is not kept, so the record length never changes. Nothing or any other
                ' length throws before copying.
                Array.Copy(value, m_sFrei, value.Length)
            End Set
        End Property
        Private m_sFrei As Byte1() = New Byte1(15) {}

#End Region

    End Class

End Namespace
