Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Mehr-Kantenabhängige Variable.
    ''' Entspricht der Datenstruktur 'UMSTECK' in der U06-Datei.
    ''' </summary>
    Public NotInheritable Class UMkanteneingabe

        Inherits Object

        Implements ISimpleCloneable(Of UMkanteneingabe)
        Implements ITransformable

        ' Version.
        Private Const s_Version As Integer = 1

        ' Profilbeschlag-Nummer.
        Private m_iBldrNr As New Byte2
        ' Abstand der Kante von a.
        Private m_iEax As New Byte2
        ' Abstand der Kante von y.
        Private m_iEay As New Byte2
        ' Eingabenummer lt. Index auf einer Kante.
        Private m_sEingabe As New Byte6
        ' Variable für die Umsteckung (Wert).
        Private m_eWert As New Byte4

#Region "Constructor"
        ''' <summary>
        ''' Standardkonstukor.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Deserialisiere.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            ' Deserialize overwrites every field from the bytes, so this constructor needs no
            ' further setup. The array must hold one complete record in the layout that Serialize
            ' produces.
            Deserialize(transformation)
        End Sub
#End Region

#Region "Eigenschaften"

        ''' <summary>
        ''' Profilbeschlag-Nummer.
        ''' (Doppelte) Byte (plus 2 byte) = 4-Byte-Integer (-2147483648 - 2147483647)
        ''' No default.
        ''' </summary>
        Public Property iBldrNr As Byte2
            Get
                Return m_iBldrNr
            End Get
            Set(ByVal value As Byte2)
                ' Rejecting Nothing keeps SizeOf, Serialize and Clone from dereferencing a missing
                ' field. Every field starts with New, so an instance never holds Nothing here.
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_iBldrNr = value
            End Set
        End Property

        ''' <summary>
        ''' Abstand der Kante von a.
        ''' (Doppelte) Byte (plus 2 byte) = 4-Byte-Integer (-2147483648 - 2147483647)
        ''' No default.
        ''' </summary>
        Public Property iEax As Byte2
            Get
                Return m_iEax
            End Get
            Set(ByVal value As Byte2)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_iEax = value
            End Set
        End Property

        ''' <summary>
        ''' Abstand der Kante von y.
        ''' (Doppelte) Byte (plus 2 byte) = 4-Byte-Integer (-2147483648 - 2147483647)
        ''' No default.
        ''' </summary>
        Public Property iEay As Byte2
            Get
                Return m_iEay
            End Get
            Set(ByVal value As Byte2)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_iEay = value
            End Set
        End Property

        ''' <summary>
        ''' Eingabenummer lt. Index auf einer Kante.
        ''' (-100000000 - 999999999)
        ''' No default.
        ''' </summary>
        Public Property sEingabe As Byte6
            Get
                Return m_sEingabe
            End Get
            Set(ByVal value As Byte6)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sEingabe = value
            End Set
        End Property

        ''' <summary>
        ''' Variable für die Umsteckung (Wert).
        ''' ((-1.000.000,000 - 1.000.000.000,000))
        ''' No default.
        '''
        ''' Empty:
        ''' POSITIVE_INFINITY (tatsächlich: 1.0E+30)
        ''' </summary>
        Public Property eWert As Byte4
            Get
                Return m_eWert
            End Get
            Set(ByVal value As Byte4)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_eWert = value
            End Set
        End Property

#End Region

#Region "ITransformable implementation"

        ''' <summary>
        ''' Version.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                ' The version is only reported through ITransformable. Serialize never writes it
                ' into the bytes, so a reader cannot tell a layout change from the data itself.
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisierung.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Deserialize reads the fields in exactly the order Serialize writes them and SizeOf
            ' counts them. The record has no tags and no length prefix, so moving, adding or
            ' removing a field in only one of the three methods shifts every later field in the
            ' byte array.
            Dim stream As New Framework.IO.ArchiveStream(transformation)
            Try
                ' The property is passed here, not the field. If Utility.Deserialize takes its
                ' argument ByRef, Visual Basic copies the result back through the setter, and the
                ' null check there runs on every field read.
                Utility.Deserialize(stream, iBldrNr)
                Utility.Deserialize(stream, iEax)
                Utility.Deserialize(stream, iEay)
                Utility.Deserialize(stream, sEingabe)
                Utility.Deserialize(stream, eWert)
            Finally
                ' Finally closes the stream even when a read fails, for example on a short array.
                ' The exception still reaches the caller, and fields read before the failure keep
                ' their new values.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Kopie dieses Objektes erzeugen.
        ''' </summary>
        Public Function Clone() As UMkanteneingabe Implements ISimpleCloneable(Of UMkanteneingabe).Clone
            ' The initializer assigns through the setters. A Clone that returned Nothing would
            ' raise ArgumentNullException here instead of producing a copy with a missing field.
            ' The objects created by New in the fresh instance are replaced.
            Return New UMkanteneingabe With _
            { _
                .iBldrNr = iBldrNr.Clone, _
                .iEax = iEax.Clone, _
                .iEay = iEay.Clone, _
                .sEingabe = sEingabe.Clone, _
                .eWert = eWert.Clone _
            }
        End Function

        ''' <summary>
        ''' Größe eines seriaisierten Objektes in Byte.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Header size.
            Dim size As Integer = 0
            ' Profilbeschlag-Nummer.
            size += Utility.SizeOf(iBldrNr)
            ' Abstand der Kante von a.
            size += Utility.SizeOf(iEax)
            ' Abstand der Kante von y.
            size += Utility.SizeOf(iEay)
            ' Eingabenummer lt. Index auf einer Kante.
            size += Utility.SizeOf(sEingabe)
            ' Variable für die Umsteckung (Wert).
            size += Utility.SizeOf(eWert)
            ' Return Size.
            Return size
        End Function

        ''' <summary>
        ''' Einserialisierung.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is presized to SizeOf, so SizeOf has to count every field written below.
            ' A new field must be added to SizeOf, Serialize and Deserialize together, at the same
            ' position in each.
            Dim stream As New Framework.IO.ArchiveStream(SizeOf)
            ' retVal is only set after all writes have succeeded. A failing write leaves the
            ' method by exception before Return, so a partial array is never returned.
            Dim retVal() As Byte = Nothing
            Try
                ' Profilbeschlag-Nummer.
                stream.WriteBytes(Utility.Serialize(iBldrNr))
                ' Abstand der Kante von a.
                stream.WriteBytes(Utility.Serialize(iEax))
                ' Abstand der Kante von y.
                stream.WriteBytes(Utility.Serialize(iEay))
                ' Eingabenummer lt. Index auf einer Kante.
                stream.WriteBytes(Utility.Serialize(sEingabe))
                ' Variable für die Umsteckung (Wert).
                stream.WriteBytes(Utility.Serialize(eWert))
                ' Return Data.
                retVal = stream.ToArray
            Finally
                ' Finally closes the stream on both the normal path and the failure path. The
                ' array was already taken with ToArray before this point.
                stream.Flush()
                stream.Close()
            End Try
            Return retVal
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Mehr-Kantenabhängige Variable.
    ''' Entspricht der Datenstruktur 'UMSTECKX' in der U06-Datei.
    ''' </summary>
    Public NotInheritable Class UMkanteneingabeX

        Inherits Object

        Implements ISimpleCloneable(Of UMkanteneingabeX)
        Implements ITransformable

        ' Version.
        Private Const s_Version As Integer = 1

        ' Profilbeschlag-Nummer.
        Private m_iBldrNr As New Byte2
        ' Abstand der Kante von a.
        Private m_iEax As New Byte2
        ' Abstand der Kante von y.
        Private m_iEay As New Byte2
        ' Eingabenummer lt. Index auf einer Kante.
        Private m_sEingabe As New Byte6X
        ' Variable für die Umsteckung (Wert).
        Private m_eWert As New Byte4

#Region "Constructor"
        ''' <summary>
        ''' Standardkonstukor.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Deserialisiere.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            ' The layout matches UMkanteneingabe field for field, except that sEingabe is a
            ' Byte6X. Deserialize expects bytes written by UMkanteneingabeX.Serialize, and the two
            ' record types are not interchangeable.
            Deserialize(transformation)
        End Sub
#End Region

#Region "Eigenschaften"

        ''' <summary>
        ''' Profilbeschlag-Nummer.
        ''' (Doppelte) Byte (plus 2 byte) = 4-Byte-Integer (-2147483648 - 2147483647)
        ''' No default.
        ''' </summary>
        Public Property iBldrNr As Byte2
            Get
                Return m_iBldrNr
            End Get
            Set(ByVal value As Byte2)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_iBldrNr = value
            End Set
        End Property

        ''' <summary>
        ''' Abstand der Kante von a.
        ''' (Doppelte) Byte (plus 2 byte) = 4-Byte-Integer (-2147483648 - 2147483647)
        ''' No default.
        ''' </summary>
        Public Property iEax As Byte2
            Get
                Return m_iEax
            End Get
            Set(ByVal value As Byte2)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_iEax = value
            End Set
        End Property

        ''' <summary>
        ''' Abstand der Kante von y.
        ''' (Doppelte) Byte (plus 2 byte) = 4-Byte-Integer (-2147483648 - 2147483647)
        ''' No default.
        ''' </summary>
        Public Property iEay As Byte2
            Get
                Return m_iEay
            End Get
            Set(ByVal value As Byte2)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_iEay = value
            End Set
        End Property

        ''' <summary>
        ''' Eingabenummer lt. Index auf einer Kante.
        ''' (-100000000 - 999999999)
        ''' No default.
        ''' </summary>
        Public Property sEingabe As Byte6X
            Get
                Return m_sEingabe
            End Get
            Set(ByVal value As Byte6X)
                ' Rejecting Nothing keeps Serialize, SizeOf and Clone working on every field.
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sEingabe = value
            End Set
        End Property

        ''' <summary>
        ''' Variable für die Umsteckung (Wert).
        ''' ((-1.000.000,000 - 1.000.000.000,000))
        ''' No default.
        '''
        ''' Empty:
        ''' POSITIVE_INFINITY (tatsächlich: 1.0E+30)
        ''' </summary>
        Public Property eWert As Byte4
            Get
                Return m_eWert
            End Get
            Set(ByVal value As Byte4)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_eWert = value
            End Set
        End Property

#End Region

#Region "ITransformable implementation"

        ''' <summary>
        ''' Version.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisierung.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The read order is the same as Serialize and SizeOf below. Changing one without the
            ' others misaligns every following field.
            Dim stream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, iBldrNr)
                Utility.Deserialize(stream, iEax)
                Utility.Deserialize(stream, iEay)
                ' This is the only field whose type differs from UMkanteneingabe. Its width comes
                ' from Utility.SizeOf(Byte6X), not from Byte6.
                Utility.Deserialize(stream, sEingabe)
                Utility.Deserialize(stream, eWert)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Kopie dieses Objektes erzeugen.
        ''' </summary>
        Public Function Clone() As UMkanteneingabeX Implements ISimpleCloneable(Of UMkanteneingabeX).Clone
            ' The initializer runs the setters, so each cloned field passes the null check before
            ' it is stored.
            Return New UMkanteneingabeX With _
           { _
               .iBldrNr = iBldrNr.Clone, _
               .iEax = iEax.Clone, _
               .iEay = iEay.Clone, _
               .sEingabe = sEingabe.Clone, _
               .eWert = eWert.Clone _
           }
        End Function

        ''' <summary>
        ''' Größe eines seriaisierten Objektes in Byte.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Header size.
            Dim size As Integer = 0
            ' Profilbeschlag-Nummer.
            size += Utility.SizeOf(iBldrNr)
            ' Abstand der Kante von a.
            size += Utility.SizeOf(iEax)
            ' Abstand der Kante von y.
            size += Utility.SizeOf(iEay)
            ' Eingabenummer lt. Index auf einer Kante.
            size += Utility.SizeOf(sEingabe)
            ' Variable für die Umsteckung (Wert).
            size += Utility.SizeOf(eWert)
            ' Return Size.
            Return size
        End Function

        ''' <summary>
        ''' Einserialisierung.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The buffer size comes from SizeOf, so the fields written here must stay in step with
            ' the fields counted there.
            Dim stream As New Framework.IO.ArchiveStream(SizeOf)
            Dim retVal() As Byte = Nothing
            Try
                ' Profilbeschlag-Nummer.
                stream.WriteBytes(Utility.Serialize(iBldrNr))
                ' Abstand der Kante von a.
                stream.WriteBytes(Utility.Serialize(iEax))
                ' Abstand der Kante von y.
                stream.WriteBytes(Utility.Serialize(iEay))
                ' Eingabenummer lt. Index auf einer Kante.
                stream.WriteBytes(Utility.Serialize(sEingabe))
                ' Variable für die Umsteckung (Wert).
                stream.WriteBytes(Utility.Serialize(eWert))
                ' Return Data.
                retVal = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return retVal
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Umlaufende Dichtung.
    ''' Entspricht dem Datentyp 'PLI4000_DUM_TYPE' in der U06-Datei.
    ''' </summary>
    Public NotInheritable Class UmlaufendeDichtung

        Inherits Object

        Implements ISimpleCloneable(Of UmlaufendeDichtung)

        ''' <summary>
        ''' This type has no byte form. It implements only ISimpleCloneable, so it is copied through
        ''' Clone and never through Serialize. The four value fields start at 0 and False.
        ''' </summary>
        Private m_eLaenge As Single
        Private m_lLSPnr As Integer
        Private m_iLage As Short
        Private m_bUmlaufend As Boolean

        ' Dichtungsausführung.
        Private m_sAusf As New FixedString(4)
        ' Profilnummer.
        Private m_sProfNr As String = String.Empty

#Region "Eigenschaften"

        ''' <summary>
        ''' Länge.
        ''' </summary>
        Public Property eLaenge() As Single
            Get
                Return Me.m_eLaenge
            End Get
            Set(ByVal value As Single)
                ' Zuweisen.
                Me.m_eLaenge = value
            End Set
        End Property

        ''' <summary>
        ''' Laufende Satznummer.
        ''' </summary>
        Public Property lLSPnr() As Integer
            Get
                Return Me.m_lLSPnr
            End Get
            Set(ByVal value As Integer)
                ' Zuweisen.
                Me.m_lLSPnr = value
            End Set
        End Property

        ''' <summary>
        ''' Lage (Blatt/Flügel oder Rahmen) (0, -1).
        ''' </summary>
        Public Property iLage() As Short
            Get
                Return Me.m_iLage
            End Get
            Set(ByVal value As Short)
                ' Zuweisen.
                Me.m_iLage = value
            End Set
        End Property

        ''' <summary>
        ''' Umlaufend (TRUE/FALSE).
        ''' </summary>
        Public Property bUmlaufend() As Boolean
            Get
                Return Me.m_bUmlaufend
            End Get
            Set(ByVal value As Boolean)
                ' Zuweisen.
                Me.m_bUmlaufend = value
            End Set
        End Property

        ''' <summary>
        ''' Dichtungsausführung.
        ''' Textfeld, max. 4 Zeichen.
        ''' No default.
        ''' </summary>
        Public Property sAusf As FixedString
            Get
                Return m_sAusf
            End Get
            Set(ByVal value As FixedString)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                ' The value is wrapped in a new FixedString with the current length, which is 4
                ' from the field initializer. The stored width therefore never changes, whatever
                ' the length of the value passed in, and the caller's instance itself is never
                ' kept.
                m_sAusf = New FixedString(m_sAusf.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Profilnummer.
        ''' </summary>
        Public Property sProfNr As String
            Get
                Return m_sProfNr
            End Get
            Set(ByVal value As String)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                ' Rejecting Nothing keeps sProfNr a string at all times. It starts as
                ' String.Empty, not Nothing.
                m_sProfNr = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Kopie dieser Instanz erzeugen.
        ''' </summary>
        Public Function Clone() As UmlaufendeDichtung Implements ISimpleCloneable(Of UmlaufendeDichtung).Clone
            ' sProfNr is shared rather than copied, which is enough because .NET strings are
            ' immutable. sAusf goes through its setter, so the copy receives another new
            ' FixedString of width 4.
            Return New UmlaufendeDichtung With _
            { _
                .eLaenge = Me.eLaenge, _
                .lLSPnr = Me.lLSPnr, _
                .iLage = Me.iLage, _
                .bUmlaufend = Me.bUmlaufend, _
                .sAusf = Me.sAusf.Clone, _
                .sProfNr = Me.sProfNr _
            }
        End Function

    End Class

    ''' <summary>
    ''' Datenstruktur eines Anschlusssatzes (oben).
    ''' Entspricht dem Datentyp 'CENOVER' in der U06-Datei.
    ''' </summary>
    Public NotInheritable Class UmLesenAnschlussOben

        Inherits Object

        Implements ISimpleCloneable(Of UmLesenAnschlussOben)
        Implements ITransformable

        ' Version.
        Private Const s_Version As Integer = 1

        ' Beschlag-Schlüssel.
        Private m_sSchluessel As New Byte24
        ' Laufende-Satz-Nummer.
        Private m_sLfdNr As New Byte3
        ' Führungsleistenart und -farbe.
        Private m_sFuehrungModus As New Byte5
        ' Verschnitt.
        Private m_sFuehrungMass As New Byte5

        ' Materialart.
        Private m_sMaterialArt As New Byte1
        ' Artikelnummer.
        Private m_sAbrollprofil As New Byte11
        ' Kantungdm/modus.
        Private m_sAbrollModus As New Byte5
        ' Verschnitt.
        Private m_sAbrollMass As New Byte5

        ' Artikelnummer.
        Private m_sFlatterleiste As New Byte11
        ' Oeffnung.
        Private m_sFlatterModus As New Byte5
        ' Verschnitt.
        Private m_sFlatterMass As New Byte5

        ' Für Brandschutzverfahren
        Private m_sAbsetzMass As New Byte5
        ' Frei
        Private m_sFrei(14) As Byte1

#Region "Costructor"
        ''' <summary>
        ''' Standardkonstukor.
        ''' </summary>
        Public Sub New()
            ' m_sFrei is declared with upper bound 14, so it has 15 entries. Only this constructor
            ' runs Initialize on them; the byte constructor leaves the entries to Deserialize.
            Utility.Initialize(sFrei)
        End Sub

        ''' <summary>
        ''' Deserialisiere.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            ' Deserialize fills all 13 fields, including the 15 reserve entries, so Initialize is
            ' not needed here.
            Deserialize(transformation)
        End Sub
#End Region

#Region "Eigenschaften"

        ''' <summary>
        ''' Schlüssel für Beschlagart und Beschlaggröße.
        ''' 
        ''' def 'sSchluessel' (als 'sSchluessel' auf Client-Ebene):
        ''' (String, max. 24 Stellen)
        ''' default "Nothing".
        ''' </summary>
        Public Property sSchluessel() As Byte24
            Get
                Return m_sSchluessel
            End Get
            Set(ByVal value As Byte24)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sSchluessel = value
            End Set
        End Property

        ''' <summary>
        ''' Laufende-Satz-Nummer.
        ''' 
        ''' def 'iLfdNr' (als 'sLfdNr' auf Client-Ebene):
        ''' (Byte, max. 3 Stellen)
        ''' default "Nothing".
        ''' </summary>
        Public Property sLfdNr() As Byte3
            Get
                Return m_sLfdNr
            End Get
            Set(ByVal value As Byte3)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sLfdNr = value
            End Set
        End Property

        ''' <summary>
        ''' Führungsleistenart und -farbe.
        ''' 
        ''' Der integere Wert entspricht dem Index in der ennumerierten Liste 
        ''' der Führungsleistenarten auf Client-Ebene.
        ''' </summary>
        Public Property sFuehrungModus() As Byte5
            Get
                Return m_sFuehrungModus
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sFuehrungModus = value
            End Set
        End Property

        ''' <summary>
        ''' Verschnitt.
        ''' </summary>
        Public Property sFuehrungMass() As Byte5
            Get
                Return m_sFuehrungMass
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sFuehrungMass = value
            End Set
        End Property

        ''' <summary>
        ''' Materialart.
        ''' </summary>
        Public Property sMaterialArt() As Byte1
            Get
                Return m_sMaterialArt
            End Get
            Set(ByVal value As Byte1)
                m_sMaterialArt = value
            End Set
        End Property

        ''' <summary>
        ''' Artikelnummer.
        ''' </summary>
        Public Property sAbrollprofil() As Byte11
            Get
                Return m_sAbrollprofil
            End Get
            Set(ByVal value As Byte11)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sAbrollprofil = value
            End Set
        End Property

        ''' <summary>
        ''' Kantungdm/modus
        ''' </summary>
        Public Property sAbrollModus() As Byte5
            Get
                Return m_sAbrollModus
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sAbrollModus = value
            End Set
        End Property

        ''' <summary>
        ''' Verschnitt.
        ''' </summary>
        Public Property sAbrollMass() As Byte5
            Get
                Return m_sAbrollMass
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sAbrollMass = value
            End Set
        End Property

        ''' <summary>
        ''' Artikelnummer.
        ''' </summary>
        Public Property sFlatterleiste() As Byte11
            Get
                Return m_sFlatterleiste
            End Get
            Set(ByVal value As Byte11)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sFlatterleiste = value
            End Set
        End Property

        ''' <summary>
        ''' Oeffnung.
        ''' </summary>
        Public Property sFlatterModus() As Byte5
            Get
                Return m_sFlatterModus
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sFlatterModus = value
            End Set
        End Property

        ''' <summary>
        ''' Verschnitt.
        ''' </summary>
        Public Property sFlatterMass() As Byte5
            Get
                Return m_sFlatterMass
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sFlatterMass = value
            End Set
        End Property

        ''' <summary>
        ''' Für Brandschutzverfahren
        ''' </summary>
        Public Property sAbsetzMass() As Byte5
            Get
                Return m_sAbsetzMass
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sAbsetzMass = value
            End Set
        End Property

        ''' <summary>
        ''' Frei
        ''' </summary>
        Public Property sFrei() As Byte1()
            Get
                ' The getter returns the internal array itself. Changing its elements changes this
                ' instance, and Utility.Deserialize and Array.Copy in Clone rely on this array.
                Return m_sFrei
            End Get
            Set(ByVal value As Byte1())
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                ' The values are copied into the existing array instead of replacing it, so sFrei
                ' always keeps 15 entries. An array of any other length throws before anything is
                ' copied.
                If Not (Me.m_sFrei.Length = value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region "ITransformable implementation"

        ''' <summary>
        ''' Version.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisierung.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Thirteen fields are read in the same order as in Serialize and SizeOf. The reserve
            ' array comes last, so it absorbs no shift if an earlier field changes width.
            Dim stream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, sSchluessel)
                Utility.Deserialize(stream, sLfdNr)
                Utility.Deserialize(stream, sFuehrungModus)
                Utility.Deserialize(stream, sFuehrungMass)
                Utility.Deserialize(stream, sMaterialArt)
                Utility.Deserialize(stream, sAbrollprofil)
                Utility.Deserialize(stream, sAbrollModus)
                Utility.Deserialize(stream, sAbrollMass)
                Utility.Deserialize(stream, sFlatterleiste)
                Utility.Deserialize(stream, sFlatterModus)
                Utility.Deserialize(stream, sFlatterMass)
                Utility.Deserialize(stream, sAbsetzMass)
                Utility.Deserialize(stream, sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Kopie dieses Objektes erzeugen.
        ''' </summary>
        Public Function Clone() As UmLesenAnschlussOben Implements ISimpleCloneable(Of UmLesenAnschlussOben).Clone
            ' New runs Initialize on the reserve of result first, and Array.Copy below then
            ' overwrites all 15 entries. Array.Copy copies the elements themselves and does not
            ' call Clone on them.
            Dim result As New UmLesenAnschlussOben
            ' Schlüssel.
            result.sSchluessel = sSchluessel.Clone()
            ' Laufende Satznummer.
            result.sLfdNr = sLfdNr.Clone()
            ' Führungsleistenart und -farbe.
            result.sFuehrungModus = sFuehrungModus.Clone()
            ' Verschnitt.
            result.sFuehrungMass = sFuehrungMass.Clone()

            ' Materialart.
            result.sMaterialArt = sMaterialArt
            ' Artikelnummer.
            result.sAbrollprofil = sAbrollprofil.Clone()
            ' Kantungdm/modus.
            result.sAbrollModus = sAbrollModus.Clone()
            ' Verschnitt.
            result.sAbrollMass = sAbrollMass.Clone()

            ' Artikelnummer.
            result.sFlatterleiste = sFlatterleiste.Clone()
            ' Oeffnung.
            result.sFlatterModus = sFlatterModus.Clone()
            ' Verschnitt.
            result.sFlatterMass = sFlatterMass.Clone()

            ' Für Brandschutzverfahren
            result.sAbsetzMass = sAbsetzMass.Clone()

            ' Frei.
            System.Array.Copy(sFrei, result.sFrei, sFrei.Length)

            ' Rückgabe.
            Return result
        End Function

        ''' <summary>
        ''' Größe eines seriaisierten Objektes in Byte.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Header size.
            Dim size As Integer = 0
            ' Beschlag-Schlüssel.
            size += Utility.SizeOf(sSchluessel)
            ' Laufende-Satz-Nummer.
            size += Utility.SizeOf(sLfdNr)
            ' Führungsleistenart und -farbe.
            size += Utility.SizeOf(sFuehrungModus)
            ' Verschnitt.
            size += Utility.SizeOf(sFuehrungMass)

            ' Materialart
            size += Utility.SizeOf(sMaterialArt)
            ' Artikelnummer
            size += Utility.SizeOf(sAbrollprofil)
            ' Kantungdm/modus
            size += Utility.SizeOf(sAbrollModus)
            ' Verschnitt
            size += Utility.SizeOf(sAbrollMass)

            ' Artikelnummer
            size += Utility.SizeOf(sFlatterleiste)
            ' Oeffnung
            size += Utility.SizeOf(sFlatterModus)
            ' Verschnitt
            size += Utility.SizeOf(sFlatterMass)

            ' FÜr Brandschutzverfahren
            size += Utility.SizeOf(sAbsetzMass)

            ' Frei.
            size += Utility.SizeOf(sFrei)
            ' Rückgabe
            Return size
        End Function

        ''' <summary>
        ''' Einserialisierung.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The buffer size is taken from SizeOf. The 13 writes below must match the fields
            ' counted there, one for one and in the same order.
            Dim stream As New Framework.IO.ArchiveStream(SizeOf)
            Dim retVal() As Byte = Nothing
            Try
                ' Schlüssel.
                stream.WriteBytes(Utility.Serialize(sSchluessel))
                ' Laufende Satznummer.
                stream.WriteBytes(Utility.Serialize(sLfdNr))
                ' Führungsleistenart und -farbe.
                stream.WriteBytes(Utility.Serialize(sFuehrungModus))
                ' Verschnitt.
                stream.WriteBytes(Utility.Serialize(sFuehrungMass))

                ' Materialart.
                stream.WriteBytes(Utility.Serialize(sMaterialArt))
                ' Artikelnummer.
                stream.WriteBytes(Utility.Serialize(sAbrollprofil))
                ' Kantungdm/modus.
                stream.WriteBytes(Utility.Serialize(sAbrollModus))
                ' Verschnitt.
                stream.WriteBytes(Utility.Serialize(sAbrollMass))

                ' Artikelnummer.
                stream.WriteBytes(Utility.Serialize(sFlatterleiste))
                ' Oeffnung.
                stream.WriteBytes(Utility.Serialize(sFlatterModus))
                ' Verschnitt.
                stream.WriteBytes(Utility.Serialize(sFlatterMass))

                ' Für Brandschutverfahren
                stream.WriteBytes(Utility.Serialize(sAbsetzMass))

                ' Frei.
                stream.WriteBytes(Utility.Serialize(sFrei))

                ' Return Data.
                retVal = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return retVal
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Datenstruktur eines Anschlusssatzes (unten).
    ''' Entspricht dem Datentyp 'CENUNDER' in der U06-Datei.
    ''' </summary>
    Public NotInheritable Class UmLesenAnschlussUnten

        Inherits Object

        Implements ISimpleCloneable(Of UmLesenAnschlussUnten)
        Implements ITransformable

        ' Version.
        Private Const s_Version As Integer = 1

        ' Beschlag-Schlüssel.
        Private m_sSchluessel As New Byte24
        ' Laufende-Satz-Nummer.
        Private m_sLfdNr As New Byte3
        ' Führungsleistenart und -farbe.
        Private m_sFuehrungModus As New Byte5
        ' Verschnitt.
        Private m_sFuehrungMass As New Byte5
        ' Winkel für Schnittgeometrie.
        Private m_sSchnittwinkel As New Byte5
        ' Frei.
        Private m_sFrei(17) As Byte1

#Region "Constructor"
        ''' <summary>
        ''' Standardkonstukor.
        ''' </summary>
        Public Sub New()
            ' m_sFrei is declared with upper bound 17, so this record has 18 reserve entries, 3
            ' more than UmLesenAnschlussOben. Only this constructor runs Initialize.
            Utility.Initialize(sFrei)
        End Sub

        ''' <summary>
        ''' Deserialisiere.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            ' Deserialize fills all six fields, the reserve included, so Initialize is not called
            ' here.
            Deserialize(transformation)
        End Sub
#End Region

#Region "Eigenschaften"

        ''' <summary>
        ''' Schlüssel für Beschlagart und Beschlaggröße.
        ''' 
        ''' def 'sSchluessel' (als 'sSchluessel' auf Client-Ebene):
        ''' (String, max. 24 Stellen)
        ''' default "Nothing".
        ''' </summary>
        Public Property sSchluessel() As Byte24
            Get
                Return m_sSchluessel
            End Get
            Set(ByVal value As Byte24)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sSchluessel = value
            End Set
        End Property

        ''' <summary>
        ''' Laufende-Satz-Nummer.
        ''' 
        ''' def 'sLfdNr' (als 'sLfdNr' auf Client-Ebene):
        ''' (Byte, max. 3 Stellen)
        ''' default "Nothing".
        ''' </summary>
        Public Property sLfdNr() As Byte3
            Get
                Return m_sLfdNr
            End Get
            Set(ByVal value As Byte3)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sLfdNr = value
            End Set
        End Property

        ''' <summary>
        ''' Führungsleistenart und -farbe.
        ''' 
        ''' Der integere Wert entspricht dem Index in der ennumerierten Liste 
        ''' der Führungsleistenarten auf Client-Ebene.
        ''' </summary>
        Public Property sFuehrungModus() As Byte5
            Get
                Return m_sFuehrungModus
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sFuehrungModus = value
            End Set
        End Property

        ''' <summary>
        ''' Verschnitt.
        ''' </summary>
        Public Property sFuehrungMass() As Byte5
            Get
                Return m_sFuehrungMass
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sFuehrungMass = value
            End Set
        End Property

        ''' <summary>
        ''' Winkel für Schnittgeometrie.
        ''' </summary>
        Public Property sSchnittwinkel() As Byte5
            Get
                Return m_sSchnittwinkel
            End Get
            Set(ByVal value As Byte5)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sSchnittwinkel = value
            End Set
        End Property

        ''' <summary>
        ''' Frei!
        ''' </summary>
        Public Property sFrei() As Byte1()
            Get
                ' The internal array is returned, not a copy, so element changes through this
                ' getter affect this instance.
                Return m_sFrei
            End Get
            Set(ByVal value As Byte1())
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                ' The length must match exactly, which keeps the reserve at 18 entries and the
                ' record size constant. Values are copied into place rather than replacing the
                ' array.
                If Not (Me.m_sFrei.Length = value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region "ITransformable implementation"

        ''' <summary>
        ''' Version.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisierung.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The read order here must match Serialize and SizeOf: key, sequence number, guide
            ' mode, guide measure, cut angle, reserve.
            Dim stream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, sSchluessel)
                Utility.Deserialize(stream, sLfdNr)
                Utility.Deserialize(stream, sFuehrungModus)
                Utility.Deserialize(stream, sFuehrungMass)
                Utility.Deserialize(stream, sSchnittwinkel)
                Utility.Deserialize(stream, sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Kopie dieses Objektes erzeugen.
        ''' </summary>
        Public Function Clone() As UmLesenAnschlussUnten Implements ISimpleCloneable(Of UmLesenAnschlussUnten).Clone
            ' result comes from New, so its 18 reserve entries are initialized before Array.Copy
            ' overwrites them.
            Dim result As New UmLesenAnschlussUnten
            ' Schlüssel.
            result.sSchluessel = sSchluessel.Clone()
            ' Laufende Satznummer.
            result.sLfdNr = sLfdNr.Clone()
            ' Führungsleistenart und -farbe.
            result.sFuehrungModus = sFuehrungModus.Clone()
            ' Verschnitt.
            result.sFuehrungMass = sFuehrungMass.Clone()
            ' Schnittwinkel
            result.sSchnittwinkel = sSchnittwinkel.Clone()
            ' Frei.
            System.Array.Copy(sFrei, result.sFrei, sFrei.Length)
            ' Rückgabe.
            Return result
        End Function

        ''' <summary>
        ''' Größe eines seriaisierten Objektes in Byte.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Header size.
            Dim size As Integer = 0
            ' Beschlag-Schlüssel.
            size += Utility.SizeOf(sSchluessel)
            ' Laufende-Satz-Nummer.
            size += Utility.SizeOf(sLfdNr)
            ' Führungsleistenart und -farbe.
            size += Utility.SizeOf(sFuehrungModus)
            ' Verschnitt.
            size += Utility.SizeOf(sFuehrungMass)
            ' Winkel für Schnittgeometrie.
            size += Utility.SizeOf(sSchnittwinkel)
            ' Frei.
            size += Utility.SizeOf(sFrei)
            ' Rückgabe
            Return size
        End Function

        ''' <summary>
        ''' Einserialisierung.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The buffer is sized from SizeOf, so the six writes below must match the six fields
            ' counted there.
            Dim stream As New Framework.IO.ArchiveStream(SizeOf)
            Dim retVal() As Byte = Nothing
            Try
                ' Schlüssel.
                stream.WriteBytes(Utility.Serialize(sSchluessel))
                ' Laufende Satznummer.
                stream.WriteBytes(Utility.Serialize(sLfdNr))
                ' Führungsleistenart und -farbe.
                stream.WriteBytes(Utility.Serialize(sFuehrungModus))
                ' Verschnitt.
                stream.WriteBytes(Utility.Serialize(sFuehrungMass))
                ' Schnittwinkel
                stream.WriteBytes(Utility.Serialize(sSchnittwinkel))
                ' Frei.
                stream.WriteBytes(Utility.Serialize(sFrei))

                ' Return Data.
                retVal = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return retVal
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Profildaten/Artikel.
    ''' </summary>
    Public NotInheritable Class UmLesenArtikel
        Implements ISimpleCloneable(Of UmLesenArtikel)
        Implements ITransformable

        ' Version.
        Private Const s_Version As Integer = 1

        ' Artikelnummer.
        Private m_sArtNr As New Byte20
        ' Bezeichung.
        Private m_sBez As New Byte30
        ' Artikelmenge.
        Private m_sMenge As New Byte10
        ' Artikeleinheit.
        Private m_sEinheit As New Byte4S
        ' Kennzahlen aufgrund Einheit
        Private m_sKzEinheit As New Byte2S
        ' Preis.
        Private m_sPreis As New Byte12
        ' Bedienseite.
        Private m_sBedienSeite As New Byte1
        ' Frei.
        Private m_sFrei(9) As Byte1

#Region "Constructor"
        ''' <summary>
        ''' Standardkonstukor.
        ''' </summary>
        Public Sub New()
            ' m_sFrei is declared with upper bound 9, so this record has 10 reserve entries. Only
            ' this constructor runs Initialize on them.
            Utility.Initialize(sFrei)
        End Sub

        ''' <summary>
        ''' Deserialisiere.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            ' Deserialize fills all eight fields, including the 10 reserve entries.
            Deserialize(transformation)
        End Sub
#End Region

#Region "Eigenschaften"

        ''' <summary>
        ''' Schlüssel für Beschlagart und Beschlaggröße.
        ''' 
        ''' def 'sArtNr' (als 'sArtNr' auf Client-Ebene):
        ''' (String, max. 20 Stellen)
        ''' default "Nothing".
        ''' </summary>
        Public Property sArtNr() As Byte20
            Get
                Return m_sArtNr
            End Get
            Set(ByVal value As Byte20)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sArtNr = value
            End Set
        End Property

        ''' <summary>
        ''' Artikelbezeichnung.
        ''' </summary>
        Public Property sBez() As Byte30
            Get
                Return m_sBez
            End Get
            Set(ByVal value As Byte30)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Artikelmenge.
        ''' </summary>
        Public Property sMenge() As Byte10
            Get
                Return m_sMenge
            End Get
            Set(ByVal value As Byte10)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sMenge = value
            End Set
        End Property

        ''' <summary>
        ''' Artikeleinheit.
        ''' </summary>
        Public Property sEinheit() As Byte4S
            Get
                Return m_sEinheit
            End Get
            Set(ByVal value As Byte4S)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sEinheit = value
            End Set
        End Property

        ''' <summary>
        ''' Kennzahlen aufgrund Einheit
        ''' 
        ''' 1. Gewicht
        ''' 2. Länge/Meter
        ''' </summary>
        Public Property sKzEinheit() As Byte2S
            Get
                Return m_sKzEinheit
            End Get
            Set(ByVal value As Byte2S)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sKzEinheit = value
            End Set
        End Property


        ''' <summary>
        ''' Preis
        ''' </summary>
        Public Property sPreis() As Byte12
            Get
                Return m_sPreis
            End Get
            Set(ByVal value As Byte12)
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                m_sPreis = value
            End Set
        End Property

        ''' <summary>
        ''' Bedienungsseite.
        ''' </summary>
        Public Property sBedienSeite() As Byte1
            Get
                Return m_sBedienSeite
            End Get
            Set(ByVal value As Byte1)
                m_sBedienSeite = value
            End Set
        End Property

        ''' <summary>
        ''' Frei!
        ''' </summary>
        Public Property sFrei() As Byte1()
            Get
                ' The getter hands out the internal array. Element changes through it are changes
                ' to this instance.
                Return m_sFrei
            End Get
            Set(ByVal value As Byte1())
                If (IsNothing(value)) Then Throw New System.ArgumentNullException("value")
                ' A length other than 10 throws, which keeps the reserve width fixed. The values
                ' are copied into the existing array.
                If Not (Me.m_sFrei.Length = value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region "ITransformable implementation"

        ''' <summary>
        ''' Version.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisierung.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The eight fields are read in the same order as Serialize writes them: article
            ' number, description, quantity, unit, unit code, price, operating side, reserve.
            Dim stream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, sArtNr)
                Utility.Deserialize(stream, sBez)
                Utility.Deserialize(stream, sMenge)
                Utility.Deserialize(stream, sEinheit)
                Utility.Deserialize(stream, sKzEinheit)
                Utility.Deserialize(stream, sPreis)
                Utility.Deserialize(stream, sBedienSeite)
                Utility.Deserialize(stream, sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Kopie dieses Objektes erzeugen.
        ''' </summary>
        Public Function Clone() As UmLesenArtikel Implements ISimpleCloneable(Of UmLesenArtikel).Clone
            ' result comes from New with an initialized reserve. sBedienSeite is assigned
            ' directly, without Clone, and its setter has no null check.
            Dim result As New UmLesenArtikel
            ' Artikelnummer.
            result.sArtNr = sArtNr.Clone()
            ' Artikelbezeichnung.
            result.sBez = sBez.Clone()
            ' Artikelmenge.
            result.sMenge = sMenge.Clone()
            ' Artikeleinheit.
            result.sEinheit = sEinheit.Clone()
            ' Kennzahl
            result.sKzEinheit = sKzEinheit.Clone()
            ' Preis
            result.sPreis = sPreis.Clone()
            ' Bedienungsseite
            result.sBedienSeite = sBedienSeite
            ' Frei.
            System.Array.Copy(sFrei, result.sFrei, sFrei.Length)
            ' Rückgabe.
            Return result
        End Function

        ''' <summary>
        ''' Größe eines seriaisierten Objektes in Byte.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Header size.
            Dim size As Integer = 0
            ' Artikelnummer
            size += Utility.SizeOf(sArtNr)
            ' Artikelbezeichnung
            size += Utility.SizeOf(sBez)
            ' Artikelmenge
            size += Utility.SizeOf(sMenge)
            ' Artikeleinheit
            size += Utility.SizeOf(sEinheit)
            ' Kennzahlen aufgrund Einheit
            size += Utility.SizeOf(sKzEinheit)
            ' Preis 
            size += Utility.SizeOf(sPreis)
            ' Bedienseite.
            size += Utility.SizeOf(sBedienSeite)
            ' Frei.
            size += Utility.SizeOf(sFrei)
            ' Rückgabe
            Return size
        End Function

        ''' <summary>
        ''' Einserialisierung.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is presized from SizeOf. Every field written here has to be counted
            ' there, in the same order.
            Dim stream As New Framework.IO.ArchiveStream(SizeOf)
            Dim retVal() As Byte = Nothing
            Try
                ' Artikelnummer.
                stream.WriteBytes(Utility.Serialize(sArtNr))
                ' Artikelbezeichnung.
                stream.WriteBytes(Utility.Serialize(sBez))
                ' Artikelmenge
                stream.WriteBytes(Utility.Serialize(sMenge))
                ' Einheit
                stream.WriteBytes(Utility.Serialize(sEinheit))
                ' Kennzahlen aufgrund Einheit
                stream.WriteBytes(Utility.Serialize(sKzEinheit))
                ' Preis
                stream.WriteBytes(Utility.Serialize(sPreis))
                ' Bedienseite.
                stream.WriteBytes(Utility.Serialize(sBedienSeite))
                ' Frei.
                stream.WriteBytes(Utility.Serialize(sFrei))
                ' Return Data.
                retVal = stream.ToArray
            Finally
                ' Finally closes the stream even when a write throws. A failed call never returns
                ' a partial array.
                stream.Flush()
                stream.Close()
            End Try
            Return retVal
        End Function

#End Region

    End Class


End Namespace
