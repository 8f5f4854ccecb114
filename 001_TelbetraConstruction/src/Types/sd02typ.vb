Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types


    ''' <summary>
    ''' Die Datenstruktur für die Summenbildung.
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class sd02typ
        Implements ISimpleCloneable(Of sd02typ)
        Implements ITransformable

#Region "Klassenvariablen"

        ''' <summary>
        ''' The fields are read, sized and written in the order they are listed here. The lists in
        ''' Deserialize, SizeOf and Serialize must change together, or stored records no longer
        ''' match the fields.
        ''' </summary>
        Private m_Belegart As Char           'Belegart der zu druckenden Spo (1. Zeichen: Kennz.)

        Private m_AusFert As Char            'Kennzeichen, ob Summebild oder Fertigung

        Private m_Ausdruck As Char           'Kennzeichen, ob sofort (S)/nach Auflisten aller Druckarten (N)

        Private m_Summenbild As Char         'Kennzeichen, ob die Zuordnungstexte Auftr. oder Summe

        Private m_SummeDatei As Char         'Kennz.f.Summe/Glasfile/Profilfile

        Private m_DrKalk As Short            'Anz.d.Kalkulationsbilder

        Private m_DrList As Short            'Anz.d.Listenbilder

        Private m_DrEtik As Short            'Anz.d.vollständig gedruckten Etiketten

        Private m_DrFakt As Short            'Anz.d.zu druckenden Fakturen-Listenbilder

        Private m_DrFehl As Short            'Anz.d.fehlerhaften Druckdateien

        Private m_datum As FixedString            'Datum

        Private m_bearbeiter As FixedString       'Bearbeiter

        Private m_modus As FixedString            'Beschreibungstext

        ''' <summary>
        ''' This field is fixed at 24 characters by the constructors, whatever path is assigned.
        ''' </summary>
        Private m_Pfad As FixedString             'Pfadangabe zum Datendirektory

        Private m_iRollAusw As Short

        Private m_lHandleErf As Int32

#End Region

#Region "Konstanten"

        ''' <summary>
        ''' This version is only reported through ITransformable.Version. Serialize never writes it
        ''' into the bytes.
        ''' </summary>
        Private Const s_Version As Int32 = 1

#End Region

#Region "Konstruktor"

        ''' <summary>
        ''' Der parameterlose Konstruktor.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' The widths 10, 15, 30 and 24 stay for the life of the object, so the four strings
            ' take 79 characters of the record. The Char, Short and Int32 fields need no setup.
            m_datum = New FixedString(10)
            m_bearbeiter = New FixedString(15)
            m_modus = New FixedString(30)
            m_Pfad = New FixedString(24)
        End Sub

        ''' <summary>
        ''' Konstruktor, der ein Struktur-Objekt aus einem Byte-Array heraus erstellt.
        ''' </summary>
        ''' <param name="transformation">Ein Bytearray.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal transformation As Byte())
            ' These allocations must come before Deserialize, because the string setters take
            ' their width from the existing field and would fail on Nothing.
            m_datum = New FixedString(10)
            m_bearbeiter = New FixedString(15)
            m_modus = New FixedString(30)
            m_Pfad = New FixedString(24)
            Deserialize(transformation)
        End Sub

#End Region

#Region "Eigenschaften"

        ''' <summary>
        ''' Zugriff auf das Element Belegart.
        ''' </summary>
        ''' <value>Ein Wert vom Typ Belegart</value>
        ''' <remarks></remarks>
        Public Property Belegart() As Char
            Get
                Return m_Belegart
            End Get
            Set(ByVal value As Char)
                m_Belegart = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element AusFert.
        ''' </summary>
        ''' <value>Ein Wert vom Typ AusFert</value>
        ''' <remarks></remarks>
        Public Property AusFert() As Char
            Get
                Return m_AusFert
            End Get
            Set(ByVal value As Char)
                m_AusFert = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element Ausdruck.
        ''' </summary>
        ''' <value>Ein Wert vom Typ Ausdruck</value>
        ''' <remarks></remarks>
        Public Property Ausdruck() As Char
            Get
                Return m_Ausdruck
            End Get
            Set(ByVal value As Char)
                m_Ausdruck = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element Summenbild.
        ''' </summary>
        ''' <value>Ein Wert vom Typ Summenbild</value>
        ''' <remarks></remarks>
        Public Property Summenbild() As Char
            Get
                Return m_Summenbild
            End Get
            Set(ByVal value As Char)
                m_Summenbild = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element SummeDatei.
        ''' </summary>
        ''' <value>Ein Wert vom Typ SummeDatei</value>
        ''' <remarks></remarks>
        Public Property SummeDatei() As Char
            Get
                Return m_SummeDatei
            End Get
            Set(ByVal value As Char)
                m_SummeDatei = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element DrKalk.
        ''' </summary>
        ''' <value>Ein Wert vom Typ DrKalk</value>
        ''' <remarks></remarks>
        Public Property DrKalk() As Short
            Get
                Return m_DrKalk
            End Get
            Set(ByVal value As Short)
                m_DrKalk = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element DrList.
        ''' </summary>
        ''' <value>Ein Wert vom Typ DrList</value>
        ''' <remarks></remarks>
        Public Property DrList() As Short
            Get
                Return m_DrList
            End Get
            Set(ByVal value As Short)
                m_DrList = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element DrEtik.
        ''' </summary>
        ''' <value>Ein Wert vom Typ DrEtik</value>
        ''' <remarks></remarks>
        Public Property DrEtik() As Short
            Get
                Return m_DrEtik
            End Get
            Set(ByVal value As Short)
                m_DrEtik = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element DrFakt.
        ''' </summary>
        ''' <value>Ein Wert vom Typ DrFakt</value>
        ''' <remarks></remarks>
        Public Property DrFakt() As Short
            Get
                Return m_DrFakt
            End Get
            Set(ByVal value As Short)
                m_DrFakt = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element DrFehl.
        ''' </summary>
        ''' <value>Ein Wert vom Typ DrFehl</value>
        ''' <remarks></remarks>
        Public Property DrFehl() As Short
            Get
                Return m_DrFehl
            End Get
            Set(ByVal value As Short)
                m_DrFehl = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element datum.
        ''' </summary>
        ''' <value>Ein Wert vom Typ datum</value>
        ''' <remarks></remarks>
        Public Property datum() As FixedString
            Get
                Return m_datum
            End Get
            Set(ByVal value As FixedString)
                ' Nothing is refused, so the field always exists with its width for Serialize and
                ' Clone.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The width stays 10 whatever value's length, and the caller's object is not kept.
                m_datum = New FixedString(m_datum.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element bearbeiter.
        ''' </summary>
        ''' <value>Ein Wert vom Typ bearbeiter</value>
        ''' <remarks></remarks>
        Public Property bearbeiter() As FixedString
            Get
                Return m_bearbeiter
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The width stays 15, and the object passed in is not stored.
                m_bearbeiter = New FixedString(m_bearbeiter.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element modus.
        ''' </summary>
        ''' <value>Ein Wert vom Typ modus</value>
        ''' <remarks></remarks>
        Public Property modus() As FixedString
            Get
                Return m_modus
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The width stays 30, and the object passed in is not stored.
                m_modus = New FixedString(m_modus.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element Pfad.
        ''' </summary>
        ''' <value>Ein Wert vom Typ Pfad</value>
        ''' <remarks></remarks>
        Public Property Pfad() As FixedString
            Get
                Return m_Pfad
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The width stays 24, and the object passed in is not stored.
                m_Pfad = New FixedString(m_Pfad.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element iRollAusw.
        ''' </summary>
        ''' <value>Ein Wert vom Typ iRollAusw</value>
        ''' <remarks></remarks>
        Public Property iRollAusw() As Short
            Get
                Return m_iRollAusw
            End Get
            Set(ByVal value As Short)
                m_iRollAusw = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element lHandleErf.
        ''' </summary>
        ''' <value>Ein Wert vom Typ lHandleErf</value>
        ''' <remarks></remarks>
        Public Property lHandleErf() As Int32
            Get
                Return m_lHandleErf
            End Get
            Set(ByVal value As Int32)
                m_lHandleErf = value
            End Set
        End Property

#End Region

#Region "ITransformable-Eigenschaften"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "Methoden"

        ''' <summary>
        ''' Erzeugt ein Struktur-Objekt aus einem Byte-Array heraus.
        ''' </summary>
        ''' <param name="transformation">Das Byte-Array.</param>
        ''' <remarks></remarks>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The fields are read in the order Serialize writes them. There is no check of array
            ' length or version before reading.
            Dim deserializationStream As ArchiveStream = New ArchiveStream(transformation)
            Try
                Utility.Deserialize(deserializationStream, Belegart)
                Utility.Deserialize(deserializationStream, AusFert)
                Utility.Deserialize(deserializationStream, Ausdruck)
                Utility.Deserialize(deserializationStream, Summenbild)
                Utility.Deserialize(deserializationStream, SummeDatei)
                Utility.Deserialize(deserializationStream, DrKalk)
                Utility.Deserialize(deserializationStream, DrList)
                Utility.Deserialize(deserializationStream, DrEtik)
                Utility.Deserialize(deserializationStream, DrFakt)
                Utility.Deserialize(deserializationStream, DrFehl)
                Utility.Deserialize(deserializationStream, datum)
                Utility.Deserialize(deserializationStream, bearbeiter)
                Utility.Deserialize(deserializationStream, modus)
                Utility.Deserialize(deserializationStream, Pfad)
                Utility.Deserialize(deserializationStream, iRollAusw)
                Utility.Deserialize(deserializationStream, lHandleErf)
            Finally
                ' Flush and Close run even when a read throws. Any fields read before that point
                ' keep their new values.
                deserializationStream.Flush()
                deserializationStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Erzeugt eine tiefe Kopie des Objektes.
        ''' </summary>
        ''' <returns>Die Kopie.</returns>
        ''' <remarks></remarks>
        Public Function Clone() As sd02typ Implements ISimpleCloneable(Of sd02typ).Clone
            ' Every member is either a value type or a FixedString whose setter builds a new
            ' object, so the copy shares no objects with the original.
            Dim copy As sd02typ = New sd02typ
            copy.Belegart = Belegart
            copy.AusFert = AusFert
            copy.Ausdruck = Ausdruck
            copy.Summenbild = Summenbild
            copy.SummeDatei = SummeDatei
            copy.DrKalk = DrKalk
            copy.DrList = DrList
            copy.DrEtik = DrEtik
            copy.DrFakt = DrFakt
            copy.DrFehl = DrFehl
            copy.datum = datum.Clone
            copy.bearbeiter = bearbeiter.Clone
            copy.modus = modus.Clone
            copy.Pfad = Pfad.Clone
            copy.iRollAusw = iRollAusw
            copy.lHandleErf = lHandleErf


            Return copy

        End Function

        ''' <summary>
        ''' Die Größe für das serialisierte Strukturobjekt
        ''' </summary>
        ''' <returns>Feste, benötigte Bytes.</returns>
        ''' <remarks></remarks>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' The sum runs in the same order as Serialize. The four strings alone give 10 + 15 +
            ' 30 + 24 = 79 characters.
            Return 0 _
                + Utility.SizeOf(Belegart) _
                + Utility.SizeOf(AusFert) _
                + Utility.SizeOf(Ausdruck) _
                + Utility.SizeOf(Summenbild) _
                + Utility.SizeOf(SummeDatei) _
                + Utility.SizeOf(DrKalk) _
                + Utility.SizeOf(DrList) _
                + Utility.SizeOf(DrEtik) _
                + Utility.SizeOf(DrFakt) _
                + Utility.SizeOf(DrFehl) _
                + Utility.SizeOf(datum) _
                + Utility.SizeOf(bearbeiter) _
                + Utility.SizeOf(modus) _
                + Utility.SizeOf(Pfad) _
                + Utility.SizeOf(iRollAusw) _
                + Utility.SizeOf(lHandleErf)
        End Function

        ''' <summary>
        ''' Serialisiert das Objekt.
        ''' </summary>
        ''' <returns>Ein Byte-Array.</returns>
        ''' <remarks></remarks>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with SizeOf, so every field written below has to be counted
            ' there.
            Dim serializationStream As ArchiveStream = New ArchiveStream(SizeOf)
            ' If a write throws, this stays Nothing; the exception passes out after the Finally
            ' block.
            Dim tmpArray As Byte() = Nothing
            Try
                ' The write order is the record layout and must match Deserialize.
                serializationStream.WriteBytes(Utility.Serialize(Belegart))
                serializationStream.WriteBytes(Utility.Serialize(AusFert))
                serializationStream.WriteBytes(Utility.Serialize(Ausdruck))
                serializationStream.WriteBytes(Utility.Serialize(Summenbild))
                serializationStream.WriteBytes(Utility.Serialize(SummeDatei))
                serializationStream.WriteBytes(Utility.Serialize(DrKalk))
                serializationStream.WriteBytes(Utility.Serialize(DrList))
                serializationStream.WriteBytes(Utility.Serialize(DrEtik))
                serializationStream.WriteBytes(Utility.Serialize(DrFakt))
                serializationStream.WriteBytes(Utility.Serialize(DrFehl))
                serializationStream.WriteBytes(Utility.Serialize(datum))
                serializationStream.WriteBytes(Utility.Serialize(bearbeiter))
                serializationStream.WriteBytes(Utility.Serialize(modus))
                serializationStream.WriteBytes(Utility.Serialize(Pfad))
                serializationStream.WriteBytes(Utility.Serialize(iRollAusw))
                serializationStream.WriteBytes(Utility.Serialize(lHandleErf))
                ' The array is taken here, before the Finally block closes the stream.
                tmpArray = serializationStream.ToArray

            Finally
                serializationStream.Flush()
                serializationStream.Close()
            End Try
            Return tmpArray
        End Function
#End Region

    End Class

End Namespace
