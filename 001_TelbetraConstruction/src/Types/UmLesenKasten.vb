Namespace Types
    ''' <summary>
    ''' Exportgerät Wandkasten
    ''' </summary>
    ''' <version>Version 1.49.2850.xxxx</version>
    Public NotInheritable Class UmLesenKasten
        Implements ISimpleCloneable(Of UmLesenKasten)
        Implements ITransformable

        ' Deklarationen vorsehen.
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Every element of sFrei is filled before use; the array holds 6 entries (upper bound 5).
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
            ' them. Changing the order or the set of fields in only one of the three places shifts
            ' every later field in the byte record.
            Dim serialization As New Framework.IO.ArchiveStream(transformation)
            ' A failed read leaves the fields read before it already replaced, so the instance may
            ' hold part old and part new data.
            Try
                Utility.Deserialize(serialization, sKbez)
                Utility.Deserialize(serialization, sBez)
                Utility.Deserialize(serialization, sHoehe)
                Utility.Deserialize(serialization, sTiefe)
                Utility.Deserialize(serialization, sEinstandKopplung)
                Utility.Deserialize(serialization, sBermodusAuswerten)
                Utility.Deserialize(serialization, sPanzerZugabe)
                Utility.Deserialize(serialization, sAussenprofilOben)
                Utility.Deserialize(serialization, sProfileDa)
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
        Public Function Clone() As UmLesenKasten Implements ISimpleCloneable(Of UmLesenKasten).Clone

            Dim result As New UmLesenKasten

            ' The fixed-size fields are cloned, so the new instance does not share them with this
            ' one.
            result.sKbez = sKbez.Clone
            result.sBez = sBez.Clone
            result.sHoehe = sHoehe.Clone
            result.sTiefe = sTiefe.Clone
            result.sEinstandKopplung = sEinstandKopplung.Clone
            result.sBermodusAuswerten = sBermodusAuswerten
            result.sPanzerZugabe = sPanzerZugabe.Clone
            result.sAussenprofilOben = sAussenprofilOben.Clone
            result.sProfileDa = sProfileDa
            ' This clones into the 6-element array the new instance already owns. Both were
            ' allocated with the same bound, so the lengths always match.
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
                 + Utility.SizeOf(sKbez) _
                 + Utility.SizeOf(sBez) _
                 + Utility.SizeOf(sHoehe) _
                 + Utility.SizeOf(sTiefe) _
                 + Utility.SizeOf(sEinstandKopplung) _
                 + Utility.SizeOf(sBermodusAuswerten) _
                 + Utility.SizeOf(sPanzerZugabe) _
                 + Utility.SizeOf(sAussenprofilOben) _
                 + Utility.SizeOf(sProfileDa) _
                 + Utility.SizeOf(sFrei)

        End Function

        ''' <summary>
        ''' Überträgt die Daten dieser Instanz nach archivSream().
        ''' </summary>
        ''' <returns>Datensatz mit Instanzdaten.</returns>
        ''' <remarks>Serialisiert die Instanz in das Bytefeld.</remarks>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' The stream is created with the size from SizeOf, which therefore has to count the
            ' same fields that are written below.
            Dim serialization As New Framework.IO.ArchiveStream(Me.SizeOf())
            Dim transformation As Byte() = Nothing
            Try

                serialization.WriteBytes(Utility.Serialize(sKbez))
                serialization.WriteBytes(Utility.Serialize(sBez))
                serialization.WriteBytes(Utility.Serialize(sHoehe))
                serialization.WriteBytes(Utility.Serialize(sTiefe))
                serialization.WriteBytes(Utility.Serialize(sEinstandKopplung))
                serialization.WriteBytes(Utility.Serialize(sBermodusAuswerten))
                serialization.WriteBytes(Utility.Serialize(sPanzerZugabe))
                serialization.WriteBytes(Utility.Serialize(sAussenprofilOben))
                serialization.WriteBytes(Utility.Serialize(sProfileDa))
                serialization.WriteBytes(Utility.Serialize(sFrei))

                ' The bytes are taken inside Try, before Finally closes the stream.
                transformation = serialization.ToArray

            Finally
                serialization.Flush()
                serialization.Close()
            End Try

            Return transformation
        End Function


#Region "icEWandkasten"

        ''' <summary>
        ''' Bezeichnung des exports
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
        ''' Bezeichnung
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
        ''' Höhe des kastens, mm
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sHoehe As Byte5
            Get
                Return m_sHoehe
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sHoehe = value
            End Set
        End Property
        Private m_sHoehe As Byte5 = New Byte5

        ''' <summary>
        ''' Tiefe
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sTiefe As Byte5
            Get
                Return m_sTiefe
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sTiefe = value
            End Set
        End Property
        Private m_sTiefe As Byte5 = New Byte5

        ''' <summary>
        ''' Einstand/kopplung
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sEinstandKopplung As Byte5
            Get
                Return m_sEinstandKopplung
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEinstandKopplung = value
            End Set
        End Property
        Private m_sEinstandKopplung As Byte5 = New Byte5

        ''' <summary>
        ''' Bermodus auswerten (1: Ja oder 2: Nein)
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
        ''' Panzerzugabe
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sPanzerZugabe As Byte5
            Get
                Return m_sPanzerZugabe
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sPanzerZugabe = value
            End Set
        End Property
        Private m_sPanzerZugabe As Byte5 = New Byte5

        ''' <summary>
        ''' Missingfiller Aussenprofil oben
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sAussenprofilOben As Byte11
            Get
                Return m_sAussenprofilOben
            End Get
            Set(value As Byte11)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAussenprofilOben = value
            End Set
        End Property
        Private m_sAussenprofilOben As Byte11 = New Byte11

        ''' <summary>
        ''' Ausenprofil oben: Ja=1/Nein=0
        ''' </summary>
        ''' <version>Version 1.49.2850.xxxx</version>
        Public Property sProfileDa As Byte1
            Get
                Return m_sProfileDa
            End Get
            Set(value As Byte1)
                m_sProfileDa = value
            End Set
        End Property
        Private m_sProfileDa As Byte1 = New Byte1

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
                ' The elements are copied into the existing 6-element array and the caller's array
                ' is not kept, so the record length never changes. Nothing or any other length
                ' throws before anything is copied.
                Array.Copy(value, m_sFrei, value.Length)
            End Set
        End Property
        Private m_sFrei As Byte1() = New Byte1(5) {}

#End Region

    End Class

End Namespace
