Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types


    ''' <summary>
    ''' Die Datenstruktur der Posanzeige.
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class sd01typ
        Implements ISimpleCloneable(Of sd01typ)
        Implements ITransformable

#Region "Klassenvariablen"

        ''' <summary>
        ''' The fields are read, sized and written in exactly the order they are listed here, in
        ''' Deserialize, SizeOf and Serialize alike. Adding, removing or moving a field means
        ''' changing all three lists the same way, or stored records no longer line up with the
        ''' fields.
        ''' </summary>
        Private m_csanzeige As FixedString         'Btrieve-Filter für Posanzeige

        Private m_rufprogramm As FixedString       'Name des aufzurufenden Programms

        Private m_aufrufprogramm As FixedString    'Name des rufenden Programms

        Private m_aufruffunind As Short            'Index der aufzurufenden Funktion

        Private m_posstatus As Char                'Pos ist neu (' '), gesichert (S) oder Druck noetig (D)

        Private m_posfolgeindex As Short           'Index der folgenden Pos (alle < 1000 belassen, kein LS auf LS)

        Private m_fehler As Short                  'Fehlernummer eines Programms ist hier abzulegen

        Private m_fertaufpos As Byte12             'Fertigungsauftragsnummer und Postype

        Private m_fertlospos As Byte12             'Fertigungslosnummer und Postype

        Private m_atnr As Byte12                   'Artikelnummer und Suchbegriff

        Private m_beleglaufnr As Short              'Beleglaufnummer zur Prüfung der Summebildzuordnung

        Private m_posken As Char                        'LS-Kennzeichen

        Private m_pos As Byte8                     'Positionsnummer (ursprüngliche char pos(3))

        Private m_poskey As Byte4                  'Positionssuchkey

        Private m_posind As Short                  'flag filtert die zu druckende Position (PoSanzeige / Schnitttypen)

        Private m_stck As Single                 'Stückzahl zur doppelten Löschung bei der Summenbildung

        Private m_reststueck As Char             'wird bei der Summenbildung zur Auswahl der letzten Pos innerhalb

        Private m_losbild As Char

        Private m_materialberech As Char         'Kennzeichen, das nur die Summe der L?ngen mit entsprechenden Zusätzen

        Private m_NachKomma As Short             'Nachkommastellen bei allgemeinen Positionen (nur bei Profilpos sind es

        Private m_rundnachkomma As Char          'für die Schnitttypen wegen der runden Zahlen für Maschinen eingeführt

        Private m_materialartpos As Char            'für Alufertigung

        Private m_kgpreiskalk As Single          'kalk. Kammer zur Berechnung

        Private m_artikelvorhanden As Char          'Kennzeichen, ob Artikel in Faktura

        Private m_aanz As Short                  'Kennzeichen, wie oft der Artikel

        Private m_kenn As Char                  'Kennung, die Folgend angehangen wird (<!-Begriff-> wird übertragen, sonst nicht.

        Private m_rabbes As Char                'Kennzeichen, das angibt, welche Verdichtung aufgez?hlt wird.

        Private m_errorflag As Char             'Kennzeichen, das der aufgerufenen Funkt. mit gegeben wird, um bestimmte Prüfungen

#End Region

#Region "Konstanten"

        ''' <summary>
        ''' This version is only reported through ITransformable.Version. Serialize never writes it
        ''' into the bytes, so the byte array itself carries no marker of which layout produced it.
        ''' </summary>
        Private Const s_Version As Int32 = 1

#End Region

#Region "Konstruktor"

        ''' <summary>
        ''' Der parameterlose Konstruktor.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' The widths 3, 8 and 8 set here stay for the life of the object, because the setters
            ' always rebuild the string with the current field's length. Together these three
            ' strings take 19 characters of the record.
            m_csanzeige = New FixedString(3)
            m_rufprogramm = New FixedString(8)
            m_aufrufprogramm = New FixedString(8)
            ' The byte blocks are created here so that no property starts out as Nothing. Their
            ' setters reject Nothing too, so Serialize and Clone can always call into them.
            m_fertaufpos = New Byte12
            m_fertlospos = New Byte12
            m_atnr = New Byte12
            m_pos = New Byte8
            m_poskey = New Byte4
        End Sub

        ''' <summary>
        ''' Konstruktor, der ein Struktur-Objekt aus einem Byte-Array heraus erstellt.
        ''' </summary>
        ''' <param name="transformation">Ein Bytearray.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal transformation As Byte())
            ' These are the same allocations as in the parameterless constructor, and they must
            ' come before Deserialize. Deserialize works through the properties, and the
            ' FixedString setters read the width from the existing field, which would fail if the
            ' field were still Nothing.
            m_csanzeige = New FixedString(3)
            m_rufprogramm = New FixedString(8)
            m_aufrufprogramm = New FixedString(8)
            m_fertaufpos = New Byte12
            m_fertlospos = New Byte12
            m_atnr = New Byte12
            m_pos = New Byte8
            m_poskey = New Byte4
            Deserialize(transformation)
        End Sub

#End Region

#Region "Eigenschaften"

        ''' <summary>
        ''' Zugriff auf das Element csanzeige.
        ''' </summary>
        ''' <value>Ein Wert vom Typ csanzeige</value>
        ''' <remarks></remarks>
        Public Property csanzeige() As FixedString
            Get
                Return m_csanzeige
            End Get
            Set(ByVal value As FixedString)
                ' Nothing is refused rather than stored, so the field always exists with its fixed
                ' width for Serialize, SizeOf and Clone.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A new FixedString of the existing length is built, so the width stays 3 whatever
                ' the length of value. The caller's object is not kept, so later changes to it do
                ' not reach this record.
                m_csanzeige = New FixedString(m_csanzeige.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element rufprogramm.
        ''' </summary>
        ''' <value>Ein Wert vom Typ rufprogramm</value>
        ''' <remarks></remarks>
        Public Property rufprogramm() As FixedString
            Get
                Return m_rufprogramm
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' As with csanzeige, the width stays 8 and the object passed in is not kept.
                m_rufprogramm = New FixedString(m_rufprogramm.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element aufrufprogramm.
        ''' </summary>
        ''' <value>Ein Wert vom Typ aufrufprogramm</value>
        ''' <remarks></remarks>
        Public Property aufrufprogramm() As FixedString
            Get
                Return m_aufrufprogramm
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The width stays 8 here as well, and value itself is not stored.
                m_aufrufprogramm = New FixedString(m_aufrufprogramm.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element aufruffunind.
        ''' </summary>
        ''' <value>Ein Wert vom Typ aufruffunind</value>
        ''' <remarks></remarks>
        Public Property aufruffunind() As Short
            Get
                Return m_aufruffunind
            End Get
            Set(ByVal value As Short)
                m_aufruffunind = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element posstatus.
        ''' </summary>
        ''' <value>Ein Wert vom Typ posstatus</value>
        ''' <remarks></remarks>
        Public Property posstatus() As Char
            Get
                Return m_posstatus
            End Get
            Set(ByVal value As Char)
                m_posstatus = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element posfolgeindex.
        ''' </summary>
        ''' <value>Ein Wert vom Typ posfolgeindex</value>
        ''' <remarks></remarks>
        Public Property posfolgeindex() As Short
            Get
                Return m_posfolgeindex
            End Get
            Set(ByVal value As Short)
                m_posfolgeindex = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element fehler.
        ''' </summary>
        ''' <value>Ein Wert vom Typ fehler</value>
        ''' <remarks></remarks>
        Public Property fehler() As Short
            Get
                Return m_fehler
            End Get
            Set(ByVal value As Short)
                m_fehler = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element fertaufpos.
        ''' </summary>
        ''' <value>Ein Wert vom Typ fertaufpos</value>
        ''' <remarks></remarks>
        Public Property fertaufpos() As Byte12
            Get
                Return m_fertaufpos
            End Get
            Set(ByVal value As Byte12)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Unlike the string properties, the given object is stored as it is. Caller and
                ' record then share it, and changes made through either one show in both.
                m_fertaufpos = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element fertlospos.
        ''' </summary>
        ''' <value>Ein Wert vom Typ fertlospos</value>
        ''' <remarks></remarks>
        Public Property fertlospos() As Byte12
            Get
                Return m_fertlospos
            End Get
            Set(ByVal value As Byte12)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' This is stored by reference, the same as fertaufpos.
                m_fertlospos = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element atnr.
        ''' </summary>
        ''' <value>Ein Wert vom Typ atnr</value>
        ''' <remarks></remarks>
        Public Property atnr() As Byte12
            Get
                Return m_atnr
            End Get
            Set(ByVal value As Byte12)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' This is stored by reference, the same as fertaufpos.
                m_atnr = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element beleglaufnr.
        ''' </summary>
        ''' <value>Ein Wert vom Typ beleglaufnr</value>
        ''' <remarks></remarks>
        Public Property beleglaufnr() As Short
            Get
                Return m_beleglaufnr
            End Get
            Set(ByVal value As Short)
                m_beleglaufnr = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element posken.
        ''' </summary>
        ''' <value>Ein Wert vom Typ posken</value>
        ''' <remarks></remarks>
        Public Property posken() As Char
            Get
                Return m_posken
            End Get
            Set(ByVal value As Char)
                m_posken = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element pos.
        ''' </summary>
        ''' <value>Ein Wert vom Typ pos</value>
        ''' <remarks></remarks>
        Public Property pos() As Byte8
            Get
                Return m_pos
            End Get
            Set(ByVal value As Byte8)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' This is stored by reference, the same as the Byte12 fields.
                m_pos = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element poskey.
        ''' </summary>
        ''' <value>Ein Wert vom Typ poskey</value>
        ''' <remarks></remarks>
        Public Property poskey() As Byte4
            Get
                Return m_poskey
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' This is stored by reference, the same as the Byte12 fields.
                m_poskey = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element posind.
        ''' </summary>
        ''' <value>Ein Wert vom Typ posind</value>
        ''' <remarks></remarks>
        Public Property posind() As Short
            Get
                Return m_posind
            End Get
            Set(ByVal value As Short)
                m_posind = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element stck.
        ''' </summary>
        ''' <value>Ein Wert vom Typ stck</value>
        ''' <remarks></remarks>
        Public Property stck() As Single
            Get
                Return m_stck
            End Get
            Set(ByVal value As Single)
                m_stck = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element reststueck.
        ''' </summary>
        ''' <value>Ein Wert vom Typ reststueck</value>
        ''' <remarks></remarks>
        Public Property reststueck() As Char
            Get
                Return m_reststueck
            End Get
            Set(ByVal value As Char)
                m_reststueck = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element losbild.
        ''' </summary>
        ''' <value>Ein Wert vom Typ losbild</value>
        ''' <remarks></remarks>
        Public Property losbild() As Char
            Get
                Return m_losbild
            End Get
            Set(ByVal value As Char)
                m_losbild = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element materialberech.
        ''' </summary>
        ''' <value>Ein Wert vom Typ materialberech</value>
        ''' <remarks></remarks>
        Public Property materialberech() As Char
            Get
                Return m_materialberech
            End Get
            Set(ByVal value As Char)
                m_materialberech = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element NachKomma.
        ''' </summary>
        ''' <value>Ein Wert vom Typ NachKomma</value>
        ''' <remarks></remarks>
        Public Property NachKomma() As Short
            Get
                Return m_NachKomma
            End Get
            Set(ByVal value As Short)
                m_NachKomma = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element rundnachkomma.
        ''' </summary>
        ''' <value>Ein Wert vom Typ rundnachkomma</value>
        ''' <remarks></remarks>
        Public Property rundnachkomma() As Char
            Get
                Return m_rundnachkomma
            End Get
            Set(ByVal value As Char)
                m_rundnachkomma = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element materialartpos.
        ''' </summary>
        ''' <value>Ein Wert vom Typ materialartpos</value>
        ''' <remarks></remarks>
        Public Property materialartpos() As Char
            Get
                Return m_materialartpos
            End Get
            Set(ByVal value As Char)
                m_materialartpos = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element kgpreiskalk.
        ''' </summary>
        ''' <value>Ein Wert vom Typ kgpreiskalk</value>
        ''' <remarks></remarks>
        Public Property kgpreiskalk() As Single
            Get
                Return m_kgpreiskalk
            End Get
            Set(ByVal value As Single)
                m_kgpreiskalk = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element artikelvorhanden.
        ''' </summary>
        ''' <value>Ein Wert vom Typ artikelvorhanden</value>
        ''' <remarks></remarks>
        Public Property artikelvorhanden() As Char
            Get
                Return m_artikelvorhanden
            End Get
            Set(ByVal value As Char)
                m_artikelvorhanden = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element aanz.
        ''' </summary>
        ''' <value>Ein Wert vom Typ aanz</value>
        ''' <remarks></remarks>
        Public Property aanz() As Short
            Get
                Return m_aanz
            End Get
            Set(ByVal value As Short)
                m_aanz = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element kenn.
        ''' </summary>
        ''' <value>Ein Wert vom Typ kenn</value>
        ''' <remarks></remarks>
        Public Property kenn() As Char
            Get
                Return m_kenn
            End Get
            Set(ByVal value As Char)
                m_kenn = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element rabbes.
        ''' </summary>
        ''' <value>Ein Wert vom Typ rabbes</value>
        ''' <remarks></remarks>
        Public Property rabbes() As Char
            Get
                Return m_rabbes
            End Get
            Set(ByVal value As Char)
                m_rabbes = value
            End Set
        End Property

        ''' <summary>
        ''' Zugriff auf das Element errorflag.
        ''' </summary>
        ''' <value>Ein Wert vom Typ errorflag</value>
        ''' <remarks></remarks>
        Public Property errorflag() As Char
            Get
                Return m_errorflag
            End Get
            Set(ByVal value As Char)
                m_errorflag = value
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
            ' The fields are read in the same order Serialize writes them. Nothing here checks the
            ' array length or a version before reading, so the array must come from this same
            ' layout.
            Dim deserializationStream As ArchiveStream = New ArchiveStream(transformation)
            Try
                Utility.Deserialize(deserializationStream, csanzeige)
                Utility.Deserialize(deserializationStream, rufprogramm)
                Utility.Deserialize(deserializationStream, aufrufprogramm)
                Utility.Deserialize(deserializationStream, aufruffunind)
                Utility.Deserialize(deserializationStream, posstatus)
                Utility.Deserialize(deserializationStream, posfolgeindex)
                Utility.Deserialize(deserializationStream, fehler)
                Utility.Deserialize(deserializationStream, fertaufpos)
                Utility.Deserialize(deserializationStream, fertlospos)
                Utility.Deserialize(deserializationStream, atnr)
                Utility.Deserialize(deserializationStream, beleglaufnr)
                Utility.Deserialize(deserializationStream, posken)
                Utility.Deserialize(deserializationStream, pos)
                Utility.Deserialize(deserializationStream, poskey)
                Utility.Deserialize(deserializationStream, posind)
                Utility.Deserialize(deserializationStream, stck)
                Utility.Deserialize(deserializationStream, reststueck)
                Utility.Deserialize(deserializationStream, losbild)
                Utility.Deserialize(deserializationStream, materialberech)
                Utility.Deserialize(deserializationStream, NachKomma)
                Utility.Deserialize(deserializationStream, rundnachkomma)
                Utility.Deserialize(deserializationStream, materialartpos)
                Utility.Deserialize(deserializationStream, kgpreiskalk)
                Utility.Deserialize(deserializationStream, artikelvorhanden)
                Utility.Deserialize(deserializationStream, aanz)
                Utility.Deserialize(deserializationStream, kenn)
                Utility.Deserialize(deserializationStream, rabbes)
                Utility.Deserialize(deserializationStream, errorflag)
            Finally
                ' Flush and Close run even when a read throws. Any fields read before the failure
                ' keep their new values, so the object may then be partly overwritten.
                deserializationStream.Flush()
                deserializationStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Erzeugt eine tiefe Kopie des Objektes.
        ''' </summary>
        ''' <returns>Die Kopie.</returns>
        ''' <remarks></remarks>
        Public Function Clone() As sd01typ Implements ISimpleCloneable(Of sd01typ).Clone
            ' The new object already has its own fixed-width strings and byte blocks from the
            ' constructor. The assignments below replace them.
            Dim copy As sd01typ = New sd01typ
            copy.csanzeige = csanzeige.Clone
            copy.rufprogramm = rufprogramm.Clone
            copy.aufrufprogramm = aufrufprogramm.Clone
            copy.aufruffunind = aufruffunind
            copy.posstatus = posstatus
            copy.posfolgeindex = posfolgeindex
            copy.fehler = fehler
            ' The byte blocks must be cloned here because their setters keep the given reference.
            ' Without Clone, the copy and the original would share fertaufpos, fertlospos and
            ' atnr.
            copy.fertaufpos = fertaufpos.Clone
            copy.fertlospos = fertlospos.Clone
            copy.atnr = atnr.Clone
            copy.beleglaufnr = beleglaufnr
            copy.posken = posken
            ' pos and poskey are cloned for the same reason: their setters store the reference.
            copy.pos = pos.Clone
            copy.poskey = poskey.Clone
            copy.posind = posind
            ' The Short, Char and Single members are value types, so plain assignment already
            ' gives the copy its own value.
            copy.stck = stck
            copy.reststueck = reststueck
            copy.losbild = losbild
            copy.materialberech = materialberech
            copy.NachKomma = NachKomma
            copy.rundnachkomma = rundnachkomma
            copy.materialartpos = materialartpos
            copy.kgpreiskalk = kgpreiskalk
            copy.artikelvorhanden = artikelvorhanden
            copy.aanz = aanz
            copy.kenn = kenn
            copy.rabbes = rabbes
            copy.errorflag = errorflag

            Return copy

        End Function

        ''' <summary>
        ''' Die Größe für das serialisierte Strukturobjekt
        ''' </summary>
        ''' <returns>Feste, benötigte Bytes.</returns>
        ''' <remarks></remarks>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' The record length is the sum of the sizes of its fields, listed in the same order as
            ' Serialize. Every field has a fixed width, so the length does not depend on the
            ' content.
            Return 0 _
                + Utility.SizeOf(csanzeige) _
                + Utility.SizeOf(rufprogramm) _
                + Utility.SizeOf(aufrufprogramm) _
                + Utility.SizeOf(aufruffunind) _
                + Utility.SizeOf(posstatus) _
                + Utility.SizeOf(posfolgeindex) _
                + Utility.SizeOf(fehler) _
                + Utility.SizeOf(fertaufpos) _
                + Utility.SizeOf(fertlospos) _
                + Utility.SizeOf(atnr) _
                + Utility.SizeOf(beleglaufnr) _
                + Utility.SizeOf(posken) _
                + Utility.SizeOf(pos) _
                + Utility.SizeOf(poskey) _
                + Utility.SizeOf(posind) _
                + Utility.SizeOf(stck) _
                + Utility.SizeOf(reststueck) _
                + Utility.SizeOf(losbild) _
                + Utility.SizeOf(materialberech) _
                + Utility.SizeOf(NachKomma) _
                + Utility.SizeOf(rundnachkomma) _
                + Utility.SizeOf(materialartpos) _
                + Utility.SizeOf(kgpreiskalk) _
                + Utility.SizeOf(artikelvorhanden) _
                + Utility.SizeOf(aanz) _
                + Utility.SizeOf(kenn) _
                + Utility.SizeOf(rabbes) _
                + Utility.SizeOf(errorflag)
        End Function

        ''' <summary>
        ''' Serialisiert das Objekt.
        ''' </summary>
        ''' <returns>Ein Byte-Array.</returns>
        ''' <remarks></remarks>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with SizeOf, so SizeOf has to cover every field written below.
            Dim serializationStream As ArchiveStream = New ArchiveStream(SizeOf)
            ' If a write throws, tmpArray is never set; the exception leaves after the Finally
            ' block, and nothing is returned.
            Dim tmpArray As Byte() = Nothing
            Try
                ' The write order is the record layout and must match Deserialize field for field.
                serializationStream.WriteBytes(Utility.Serialize(csanzeige))
                serializationStream.WriteBytes(Utility.Serialize(rufprogramm))
                serializationStream.WriteBytes(Utility.Serialize(aufrufprogramm))
                serializationStream.WriteBytes(Utility.Serialize(aufruffunind))
                serializationStream.WriteBytes(Utility.Serialize(posstatus))
                serializationStream.WriteBytes(Utility.Serialize(posfolgeindex))
                serializationStream.WriteBytes(Utility.Serialize(fehler))
                serializationStream.WriteBytes(Utility.Serialize(fertaufpos))
                serializationStream.WriteBytes(Utility.Serialize(fertlospos))
                serializationStream.WriteBytes(Utility.Serialize(atnr))
                serializationStream.WriteBytes(Utility.Serialize(beleglaufnr))
                serializationStream.WriteBytes(Utility.Serialize(posken))
                serializationStream.WriteBytes(Utility.Serialize(pos))
                serializationStream.WriteBytes(Utility.Serialize(poskey))
                serializationStream.WriteBytes(Utility.Serialize(posind))
                serializationStream.WriteBytes(Utility.Serialize(stck))
                serializationStream.WriteBytes(Utility.Serialize(reststueck))
                serializationStream.WriteBytes(Utility.Serialize(losbild))
                serializationStream.WriteBytes(Utility.Serialize(materialberech))
                serializationStream.WriteBytes(Utility.Serialize(NachKomma))
                serializationStream.WriteBytes(Utility.Serialize(rundnachkomma))
                serializationStream.WriteBytes(Utility.Serialize(materialartpos))
                serializationStream.WriteBytes(Utility.Serialize(kgpreiskalk))
                serializationStream.WriteBytes(Utility.Serialize(artikelvorhanden))
                serializationStream.WriteBytes(Utility.Serialize(aanz))
                serializationStream.WriteBytes(Utility.Serialize(kenn))
                serializationStream.WriteBytes(Utility.Serialize(rabbes))
                serializationStream.WriteBytes(Utility.Serialize(errorflag))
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
