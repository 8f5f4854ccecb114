' Declares sealed record types that carry table fields: Short counters and index fields, Single
' measures, Boolean flags, strings and fixed-size arrays, each able to produce an independent copy
' of itself through Clone. Every string property starts as String.Empty and its setter throws on
' Nothing, so a string field never holds Nothing, and each Clone can copy strings back through
' those setters without an exception. Array properties return the backing array itself, and their
' setters copy into that array after comparing total lengths, so an instance keeps the same array
' object, of the same size, for its whole life. TKSdichtungsvariante and TKSevsystem embed arrays
' of other records from this file; their constructors fill them through Utility.Initialize and
' their Clone methods copy them through Utility.Clone, always into arrays the new instance has
' already allocated.
Namespace Types
#Region "Telbetra.Construction.Types.TKSeckverbindung"
    ''' --- ------- -------- 
    ''' Summary: Eckverbindung
    ''' --- ------- -------- 
    ''' Remarks: -
    ''' --- ------- -------- 
    Public NotInheritable Class TKSeckverbindung
        Implements ISimpleCloneable(Of TKSeckverbindung)

        ''
        ' Eckverbindung in Langtext
        Private m_sKbez As String = String.Empty
        ''' <summary>
        ''' Reads and writes go straight to m_sKbez; there is no conversion or trimming, so whatever
        ''' text is stored comes back unchanged.
        ''' </summary>
        Public Property sKbez() As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                ' Refusing Nothing keeps m_sKbez at String.Empty or a real string, which is the
                ' precondition the Clone below relies on when it assigns sKbez through this same
                ' setter.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property
        ''
        ' Eckverbindung E / G
        Public Property sTyp() As Char
        ''
        ' Klon erstellen
        Public Function Clone() As TKSeckverbindung Implements ISimpleCloneable(Of TKSeckverbindung).Clone
            ' sTyp is a Char value and sKbez an immutable string, so the object initialiser yields
            ' a copy that shares nothing mutable with the original; an sTyp that was never
            ' assigned is ChrW(0) and is copied as such.
            Return New TKSeckverbindung With {.sKbez = Me.sKbez, .sTyp = Me.sTyp}
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSdichtungssystem"
    ''' --- ------- -------- 
    ''' Summary: Dichtungssystem
    ''' --- ------- -------- 
    ''' Remarks: -
    ''' --- ------- -------- 
    Public NotInheritable Class TKSdichtungssystem
        Implements ISimpleCloneable(Of TKSdichtungssystem)
        ''
        ' Art der Preisberechnung
        Private m_yFormelNr(16, 2) As Byte
        ''
        ' Lieferform
        Private m_yLieferForm(16, 2) As Byte
        ''
        ' Dichtungssystem in Kurztext
        Private m_sKbez As String = String.Empty
        ''
        ' Dichtungssystem in Langtext
        Private m_sBez As String = String.Empty
        ''
        ' Dichtungssystem online bestellbar ja / nein
        Private m_sOnline As String = String.Empty

        'default ctor 
        Public Sub New()
            ' The getter returns m_yFormelNr itself, so Utility.Initialize works on the real
            ' backing array, which has 17 by 3 = 51 bytes because VB array bounds are inclusive
            ' (upper bounds 16 and 2).
            Utility.Initialize(Of Byte)(Me.yFormelNr, 0)
            ' Same treatment for m_yLieferForm, whose declared bounds (16, 2) match m_yFormelNr
            ' and also give 51 bytes.
            Utility.Initialize(Of Byte)(Me.yLieferForm, 0)
        End Sub

        ''
        ' Beim Lesen immer den Property-Zugriff benutzen, 
        ' da im Oberclass irgenwas passieren soll, was die Rückgabe davon abhängig macht. 
        ' Setzen sollte man sowieso nur über den Property-Accessor, 
        ' da sonst die Listretc. nicht initialisiert ist!
        Public Property yFormelNr() As Byte(,)
            Get
                ' Hands out the live array, not a copy: code that writes yFormelNr(3, 1) = 5
                ' through this getter changes this instance directly, which is how callers can
                ' fill single cells without going through the setter.
                Return Me.m_yFormelNr
            End Get
            Set(value As Byte(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only the total element count is compared, so any two-dimensional byte array of
                ' 51 elements is accepted; Array.Copy then transfers it in row-major order into
                ' the existing storage instead of replacing the reference, which leaves the
                ' caller's array separate from this object.
                If (Me.m_yFormelNr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                'byte array copy
                Array.Copy(value, Me.m_yFormelNr, value.Length)
            End Set
        End Property

        ''
        ' Beim Lesen immer den Property-Zugriff benutzen, 
        ' da im Oberclass irgenwas passieren soll, was die Rückgabe davon abhängig macht. 
        ' Setzen sollte man sowieso nur über den Property-Accessor, 
        ' da sonst die Listretc. nicht initialisiert ist!
        Public Property yLieferForm() As Byte(,)
            Get
                ' Live backing array again; a caller holding this reference sees every later
                ' change made through the setter or by Clone of another instance into this one.
                Return Me.m_yLieferForm
            End Get
            Set(value As Byte(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Same contract as yFormelNr: exactly 51 elements, otherwise
                ' ArgumentOutOfRangeException, and the contents are copied into the existing 17 by
                ' 3 array.
                If (Me.m_yLieferForm.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                'byte array copy
                Array.Copy(value, Me.m_yLieferForm, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Plain string accessor around m_sKbez; together with sBez and sOnline it forms the three
        ''' text fields that Clone copies after the arrays.
        ''' </summary>
        Public Property sKbez() As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property

        ''' <summary>
        ''' Kept separate from sKbez; both follow the same non-Nothing rule, so an unset value reads
        ''' back as an empty string, never Nothing.
        ''' </summary>
        Public Property sBez() As String
            Get
                Return Me.m_sBez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as free text, not as a Boolean; the only check is against Nothing, so any string,
        ''' including an empty one, is accepted.
        ''' </summary>
        Public Property sOnline() As String
            Get
                Return Me.m_sOnline
            End Get
            Set(value As String)
                ' The Nothing check is what lets Clone assign other.sOnline = Me.sOnline without a
                ' guard.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sOnline = value
            End Set
        End Property


        ''
        ' Klon erstellen
        Public Function Clone() As TKSdichtungssystem Implements ISimpleCloneable(Of TKSdichtungssystem).Clone
            ' The new instance's constructor has already allocated and initialised both 51-byte
            ' arrays, so the copies that follow fill storage of the right size and need no length
            ' check.
            Dim other As New TKSdichtungssystem
            'byteArray
            Array.Copy(Me.yFormelNr, other.yFormelNr, Me.yFormelNr.Length)
            ' Bytes are value types, so after these copies the clone's arrays are fully
            ' independent: setting other.yLieferForm(0, 0) afterwards does not alter this
            ' instance.
            Array.Copy(Me.yLieferForm, other.yLieferForm, Me.yLieferForm.Length)
            'strings
            other.sKbez = Me.sKbez
            ' Strings are immutable, so sharing the same string reference between original and
            ' clone cannot leak later changes from one to the other.
            other.sBez = Me.sBez
            other.sOnline = Me.sOnline
            ' The returned object holds its own two arrays and three strings; nothing in it
            ' aliases mutable state of Me.
            Return other
        End Function

    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSdichtungsvariante"
    ''' --- ------- -------- 
    ''' Summary: Dichtungsvariante
    ''' --- ------- -------- 
    ''' Remarks: 
    ''' --- ------- -------- 
    Public NotInheritable Class TKSdichtungsvariante
        Implements ISimpleCloneable(Of TKSdichtungsvariante)

        ''
        ' Pointer auf KS-Profil
        Public Property iPtrProf() As Short
        ''
        ' Ausführungs-Nummer
        Public Property iAusfNr() As Short
        ''
        ' Ptr auf 5 Dichtunge
        '(a1 = Richtung A, t rahmenteil=Richtung A
        Private m_tEA(4) As TKSdichtungsvarianteDichtung

        ''
        ' Preis
        Public Property ePreis() As Single
        ''
        ' Rabatt 
        Public Property eRabatt() As Single
        ''
        ' Varianten-Nummer
        Public Property iVarNr() As Short
        ''
        ' Doppelteil-Nummer
        Public Property iDoppelteilNr() As Short
        ''
        ' Pointer auf Varianten-Tabelle
        Public Property iPtrVgTab() As Short
        ''
        ' Art der Preisberechnung
        Public Property iPreisberechnung() As Short
        ''
        ' Umsatzsteuerkennzahl
        Public Property ySteuerkode() As Byte
        ''
        ' Preisgruppe
        Private m_sPrGrp As String = String.Empty
        ''' <summary>
        ''' Reads return the stored text unchanged; the setter below is the only place where
        ''' m_sPrGrp can change from outside.
        ''' </summary>
        Public Property sPrGrp() As String
            Get
                Return Me.m_sPrGrp
            End Get
            Set(value As String)
                ' Rejecting Nothing keeps m_sPrGrp a real string, which Clone depends on when it
                ' copies sPrGrp through this setter.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sPrGrp = value
            End Set
        End Property
        ''
        ' Rabattgruppe
        Private m_sRabattGrp As String = String.Empty
        ''' <summary>
        ''' Same pattern as sPrGrp: initialised to String.Empty, never Nothing.
        ''' </summary>
        Public Property sRabattGrp() As String
            Get
                Return Me.m_sRabattGrp
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sRabattGrp = value
            End Set
        End Property
        ''
        ' Bestellschlüssel
        Private m_sBestellkode As String = String.Empty
        ''' <summary>
        ''' Text accessor; an unset value reads as an empty string, not Nothing.
        ''' </summary>
        Public Property sBestellkode() As String
            Get
                Return Me.m_sBestellkode
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBestellkode = value
            End Set
        End Property
        ''
        ' Bestell-Nummer
        Private m_sBestellNr As String = String.Empty
        ''' <summary>
        ''' Last of the four string fields that Clone copies at the end of the copy sequence.
        ''' </summary>
        Public Property sBestellNr() As String
            Get
                Return Me.m_sBestellNr
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBestellNr = value
            End Set
        End Property

        'default ctor 
        Public Sub New()
            ' tEA's getter returns m_tEA, declared with upper bound 4, so Utility.Initialize
            ' receives the five-slot backing array itself; no value argument is passed here,
            ' unlike the byte and string arrays elsewhere in this file.
            Utility.Initialize(Of TKSdichtungsvarianteDichtung)(Me.tEA)
        End Sub

        ''
        ' Beim Lesen immer den Property-Zugriff benutzen, 
        ' da im Oberclass irgenwas passieren soll, was die Rückgabe davon abhängig macht. 
        ' Setzen sollte man sowieso nur über den Property-Accessor, 
        ' da sonst die Listretc. nicht initialisiert ist!
        Public Property tEA() As TKSdichtungsvarianteDichtung()
            Get
                ' Returns the five-slot backing array; assigning tEA(2) = x through this reference
                ' replaces the element inside this instance directly.
                Return Me.m_tEA
            End Get
            Set(value As TKSdichtungsvarianteDichtung())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The argument must have exactly five elements: an array declared Dim a(4) passes,
                ' while Dim a(3), with four slots, throws.
                If (Me.m_tEA.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array.Copy copies element references, so after the setter this object and the
                ' caller's array point at the same TKSdichtungsvarianteDichtung objects; a later
                ' change to a(0).sFarbe shows up here too.
                Array.Copy(value, Me.m_tEA, value.Length)
            End Set
        End Property


        ''
        ' Klon erstellen
        Public Function Clone() As TKSdichtungsvariante Implements ISimpleCloneable(Of TKSdichtungsvariante).Clone
            ' The constructor gives other its own five-slot tEA before any field is copied, so the
            ' array call below has a target of matching size.
            Dim other As New TKSdichtungsvariante
            other.iPtrProf = Me.iPtrProf
            other.iAusfNr = Me.iAusfNr
            ' The element array is passed to Utility.Clone rather than assigned, so other keeps
            ' its own backing array whatever Utility.Clone does with the elements; the array
            ' reference itself is never shared.
            Utility.Clone(Of TKSdichtungsvarianteDichtung)(Me.tEA, other.tEA)
            ' Value-typed fields such as ePreis and eRabatt are copied by assignment and need no
            ' further care.
            other.ePreis = Me.ePreis
            other.eRabatt = Me.eRabatt
            other.iVarNr = Me.iVarNr
            other.iDoppelteilNr = Me.iDoppelteilNr
            other.iPtrVgTab = Me.iPtrVgTab
            other.iPreisberechnung = Me.iPreisberechnung
            other.ySteuerkode = Me.ySteuerkode
            ' The four string properties are copied through their setters, which cannot throw here
            ' because the source values are never Nothing.
            other.sPrGrp = Me.sPrGrp
            other.sRabattGrp = Me.sRabattGrp
            other.sBestellkode = Me.sBestellkode
            other.sBestellNr = Me.sBestellNr
            ' The copy covers every property declared in this class, from iPtrProf through
            ' sBestellNr, with tEA handled separately above.
            Return other
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSdichtungsvarianteDichtung"
    ''' --- ------- -------- 
    ''' Summary: Dichtungsvariante (1)
    ''' --- ------- -------- 
    ''' Remarks: -
    ''' --- ------- -------- 
    Public NotInheritable Class TKSdichtungsvarianteDichtung
        Implements ISimpleCloneable(Of TKSdichtungsvarianteDichtung)

        ''
        ' Pointer auf Dichtung
        Public Property iPtrDi() As Short
        ''
        '  Ausführungs-Nummer
        Public Property iAusfNr() As Short
        ''
        ' Dichtungs-Farbe
        Private m_sFarbe As String = String.Empty
        ''' <summary>
        ''' Text accessor for the one string in this record; an unset value reads as String.Empty.
        ''' </summary>
        Public Property sFarbe() As String
            Get
                Return Me.m_sFarbe
            End Get
            Set(value As String)
                ' Rejecting Nothing keeps m_sFarbe a real string, so Clone's object initialiser
                ' can assign sFarbe without a check.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sFarbe = value
            End Set
        End Property

        ''
        ' Klon erstellen
        Public Function Clone() As TKSdichtungsvarianteDichtung Implements ISimpleCloneable(Of TKSdichtungsvarianteDichtung).Clone
            ' Two Short values and an immutable string make up the whole record, so this
            ' initialiser produces a fully independent copy; Utility.Clone in TKSdichtungsvariante
            ' can hand these copies out per slot.
            Return New TKSdichtungsvarianteDichtung With {.iAusfNr = Me.iAusfNr, .iPtrDi = Me.iPtrDi, .sFarbe = Me.sFarbe}
        End Function


    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSdichtungsvarianteZusatz"
    ''' --- ------- -------- 
    ''' Summary: Dichtungsvarianten-Zusatz
    ''' --- ------- -------- 
    ''' Remarks: Articles-Infos werden als Zusatzinfos übermittelt. 
    ''' Die kommen aus der TabArtikel via IKEAdoEtab kompakt übers Netz.
    ''' --- ------- -------- 
    Public NotInheritable Class TKSdichtungsvarianteZusatz
        Implements ISimpleCloneable(Of TKSdichtungsvarianteZusatz)
        ''
        ' Pointer auf KS-Profil
        Public Property iPtrProf() As Short
        ''
        ' Ausführungs-Nummer
        Public Property iAusfNr() As Short
        ''
        ' Ausführungs-Nummer
        Public Property iAusfNrDichtung() As Short
        ''
        ' Flag für exist() Variante in Artikel-Tabelle auf Server, 
        ' kommt von der TabArtikel rüber
        Public Property bExist() As Boolean
        ''
        ' Preis
        Public Property ePreis() As Single
        ''
        ' Rabatt
        Public Property eRabatt() As Single
        ''
        ' Varianten-Nummer
        Public Property iVarNr() As Short
        ''
        ' Doppelteil-Nummer
        Public Property iDoppelteilNr() As Short
        ''
        ' Art der Preisberechnung
        Public Property iPreisberechnung() As Short
        ''
        ' Umsatzsteuerkennzahl
        Public Property ySteuerkode() As Byte
        ''
        ' Preisgruppe
        Private m_sPrGrp As String = String.Empty
        ''' <summary>
        ''' Same field set as in TKSdichtungsvariante for the strings, each initialised to
        ''' String.Empty and guarded against Nothing.
        ''' </summary>
        Public Property sPrGrp() As String
            Get
                Return Me.m_sPrGrp
            End Get
            Set(value As String)
                ' Nothing is refused, so the field stays a real string for the Clone below.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sPrGrp = value
            End Set
        End Property
        ''
        ' Rabattgruppe
        Private m_sRabattGrp As String = String.Empty
        ''' <summary>
        ''' Text accessor; reads return the stored string unchanged.
        ''' </summary>
        Public Property sRabattGrp() As String
            Get
                Return Me.m_sRabattGrp
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sRabattGrp = value
            End Set
        End Property
        ''
        ' Bestellschlüssel
        Private m_sBestellkode As String = String.Empty
        ''' <summary>
        ''' Text accessor with the same non-Nothing rule as the other strings in this record.
        ''' </summary>
        Public Property sBestellkode() As String
            Get
                Return Me.m_sBestellkode
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBestellkode = value
            End Set
        End Property
        ''
        ' Bestell-Nummer
        Private m_sBestellNr As String = String.Empty
        ''' <summary>
        ''' Last string property of the record, copied as the final member in Clone.
        ''' </summary>
        Public Property sBestellNr() As String
            Get
                Return Me.m_sBestellNr
            End Get
            Set(value As String)
                ' Without this check a Nothing value could be stored and then copied by Clone as
                ' Nothing; with it, every instance keeps a non-Nothing sBestellNr.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBestellNr = value
            End Set
        End Property

        ''
        ' Klon erstellen
        Public Function Clone() As TKSdichtungsvarianteZusatz Implements ISimpleCloneable(Of TKSdichtungsvarianteZusatz).Clone
            ' Copies all fourteen properties of the record in one initialiser; unlike
            ' TKSdichtungsvariante there is no iPtrVgTab and no nested array, but iAusfNrDichtung
            ' and bExist are carried over, and every member is a value or string, so nothing is
            ' shared.
            Return New TKSdichtungsvarianteZusatz With {.iPtrProf = Me.iPtrProf, .iAusfNr = Me.iAusfNr, .iAusfNrDichtung = Me.iAusfNrDichtung, .bExist = Me.bExist, .ePreis = Me.ePreis, .eRabatt = Me.eRabatt, .iVarNr = Me.iVarNr, .iDoppelteilNr = Me.iDoppelteilNr, .iPreisberechnung = Me.iPreisberechnung, .ySteuerkode = Me.ySteuerkode, .sPrGrp = Me.sPrGrp, .sRabattGrp = Me.sRabattGrp, .sBestellkode = Me.sBestellkode, .sBestellNr = Me.sBestellNr}
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSevsystem"
    ''' --- ------- -------- 
    ''' Summary: Eckverbinder-Systeme
    ''' --- ------- -------- 
    ''' Remarks: 
    ''' ORIGIN: Telbetra.Glass.Types.TKSEVsystem
    ''' --- ------- -------- 
    Public NotInheritable Class TKSevsystem
        Implements ISimpleCloneable(Of TKSevsystem)

        ''
        ' Index in Rahmensystem-Tabelle (TabRsys origin: indexierung der eVar[] in TabAW)
        Public Property iIdxRsys() As Short
        ''
        ' Pointer auf Eckblock in CAD/Glas-Tab
        Public Property iPtrEgBl() As Short
        ''
        ' Zaehler für Vorschlaege
        Public Property iZptr() As Short
        ''
        ' Anzahl verwendeter Zeiger
        Public Property iZanz() As Short
        ''
        ' Lieferart (kl. s. )
        Public Property iLieferArt() As Short
        ''
        ' Anzahl Arbeitsgaenge
        Public Property iAnz() As Short
        ''
        ' Arbeitsgang für Eckprofil
        Public Property iEckProfil() As Short
        ''
        ' Input variable Breite wählbar (-> Position in Oberd, z.B. Kette muss mit angegeben werden )
        Public Property bVarBreite() As Boolean

        ''
        ' Stückliste
        Private m_tStk(20) As TKSevsysteil
        ''
        ' Lage des Eckblocks im Diagramm (5 = kl. S. / 6 = gr. S.)
        Public Property yLage() As Byte
        ''
        ' Eckverbinder-System in Kurztext
        Private m_sKbez As String = String.Empty
        ''' <summary>
        ''' Text accessor; follows the same non-Nothing rule as the other string properties.
        ''' </summary>
        Public Property sKbez() As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                ' Refusing Nothing keeps Clone's other.sKbez = Me.sKbez assignment from throwing.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property
        ''
        ' Eckverbinder-System in Langtext
        Private m_sBez As String = String.Empty
        ''' <summary>
        ''' Text accessor for the long text, separate from sKbez.
        ''' </summary>
        Public Property sBez() As String
            Get
                Return Me.m_sBez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property
        ''
        ' Eckverbinder-System online bestellbar ja / nein
        Private m_sOnline As String = String.Empty
        ''' <summary>
        ''' Free text, not a Boolean; any non-Nothing string is accepted.
        ''' </summary>
        Public Property sOnline() As String
            Get
                Return Me.m_sOnline
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sOnline = value
            End Set
        End Property
        ''
        ' 16 Zeichen für Druckausgabe
        Private m_sDruckText(1) As String


        'default ctor 
        Public Sub New()
            ' m_tStk has upper bound 20, so Utility.Initialize gets its 21 slots through the
            ' getter; m_sDruckText has upper bound 1, giving 2 slots, and since a freshly declared
            ' String array holds Nothing in every slot, String.Empty is passed here as the fill
            ' value.
            Utility.Initialize(Of TKSevsysteil)(Me.tStk)
            Utility.Initialize(Of String)(Me.sDruckText, String.Empty)
        End Sub


        ''
        ' Beim Lesen immer den Property-Zugriff benutzen, 
        ' da im Oberclass irgenwas passieren soll, was die Rückgabe davon abhängig macht. 
        ' Setzen sollte man sowieso nur über den Property-Accessor, 
        ' da sonst die Listretc. nicht initialisiert ist!
        Public Property tStk() As TKSevsysteil()
            Get
                ' Returns the live 21-slot parts array; writing tStk(0) through this reference
                ' replaces the element stored in this instance.
                Return Me.m_tStk
            End Get
            Set(value As TKSevsysteil())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Exactly 21 elements are required; a value declared with upper bound 20 passes,
                ' anything shorter or longer throws.
                If (Me.m_tStk.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                'Teilestruct Array copy
                Array.Copy(value, Me.m_tStk, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Returns the live 2-slot text array; unlike the scalar string properties, writes to
        ''' single elements through this reference bypass any Nothing check.
        ''' </summary>
        Public Property sDruckText() As String()
            Get
                Return Me.m_sDruckText
            End Get
            Set(value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Requires exactly 2 elements; the elements themselves are not inspected, so
                ' whatever the value array holds in each slot is copied as it is.
                If (Me.m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the two string references into the existing array, so the caller's array
                ' and this object's array stay separate objects.
                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property

        ''
        ' Klon erstellen
        Public Function Clone() As TKSevsystem Implements ISimpleCloneable(Of TKSevsystem).Clone
            ' The constructor allocates 21 parts and 2 print texts for other first, so both
            ' Utility.Clone calls below copy into arrays that already exist at the right size.
            Dim other As New TKSevsystem()
            other.iIdxRsys = Me.iIdxRsys
            other.iPtrEgBl = Me.iPtrEgBl
            other.iZptr = Me.iZptr
            other.iZanz = Me.iZanz
            other.iLieferArt = Me.iLieferArt
            other.iAnz = Me.iAnz
            other.iEckProfil = Me.iEckProfil
            other.bVarBreite = Me.bVarBreite
            ' The parts array is passed to Utility.Clone rather than assigned, so other keeps its
            ' own 21-slot backing array.
            Utility.Clone(Of TKSevsysteil)(Me.tStk, other.tStk)
            other.yLage = Me.yLage
            other.sKbez = Me.sKbez
            other.sBez = Me.sBez
            other.sOnline = Me.sOnline
            ' The type argument is inferred as String from the two arrays; other.sDruckText is
            ' again other's own backing array returned by its getter.
            Utility.Clone(Me.sDruckText, other.sDruckText)
            ' The copy covers every property of the class, with the two arrays handled by
            ' Utility.Clone and all other members by assignment.
            Return other
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSevsysteil"
    ''' --- ------- -------- 
    ''' Summary: Eckverbinder-System (1)
    ''' --- ------- -------- 
    ''' Remarks: -
    ''' ORIGIN: Telbetra.Glass.Types.TKSEVsystemTeil
    ''' --- ------- -------- 
    Public NotInheritable Class TKSevsysteil
        Implements ISimpleCloneable(Of TKSevsysteil)

        ''
        ' Verstellbar ab [mm]
        Public Property eVerstAb() As Single
        ''
        ' Gibt an, ob es sich um ein loses Eckverbinder-System handelt
        Public Property bLose() As Boolean
        ''
        ' Input variable Breite wählbar (-> Position in Oberd, z.B. Kette muss mit angegeben werden )
        Public Property bVarBreite() As Boolean
        ''
        ' Index auf Eckverbinder-System (macht doch nur in CAD/Glas-Diag Sinn, da Zeigerliste darin)
        Public Property iStdPtr() As Short
        ''
        ' Index auf Eckblock
        Private m_yEckPtr(2) As Byte
        ''
        ' Wofür es eingesetzt wird
        Public Property yWoher() As Byte

        'default ctor 
        Public Sub New()
            ' m_yEckPtr has upper bound 2, so the getter passes its three-byte backing array to
            ' Utility.Initialize with 0 as the fill value.
            Utility.Initialize(Of Byte)(Me.yEckPtr, 0)
        End Sub

        ''
        ' Beim Lesen immer den Property-Zugriff benutzen, 
        ' da im Oberclass irgenwas passieren soll, was die Rückgabe davon abhängig macht. 
        ' Setzen sollte man sowieso nur über den Property-Accessor, 
        ' da sonst die Listretc. nicht initialisiert ist!
        Public Property yEckPtr() As Byte()
            Get
                ' Returns the live three-byte array; setting yEckPtr(1) through it changes this
                ' instance directly.
                Return Me.m_yEckPtr
            End Get
            Set(value As Byte())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Exactly three elements are required; e.g. New Byte() {1, 2, 3} passes, New
                ' Byte() {1, 2} throws.
                If (Me.m_yEckPtr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                'byte array copy
                Array.Copy(value, Me.m_yEckPtr, value.Length)
            End Set
        End Property

        ''
        ' Klon erstellen
        Public Function Clone() As TKSevsysteil Implements ISimpleCloneable(Of TKSevsysteil).Clone
            ' The new instance allocates its own three-byte yEckPtr in its constructor, so the
            ' Array.Copy below has a target of matching length.
            Dim other As New TKSevsysteil
            other.eVerstAb = Me.eVerstAb
            other.bLose = Me.bLose
            other.bVarBreite = Me.bVarBreite
            other.iStdPtr = Me.iStdPtr
            'byteArray
            Array.Copy(Me.yEckPtr, other.yEckPtr, Me.yEckPtr.Length)
            ' Bytes are values, so after the earlier Array.Copy the clone's yEckPtr is independent
            ' of this instance.
            other.yWoher = Me.yWoher
            ' Every property of the record is copied, the byte array by value and the rest by
            ' assignment.
            Return other
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSflgsystemAllg"
    ''' --- ------- -------- 
    ''' Summary: Fenster-Flügel-System
    ''' --- ------- -------- 
    ''' Remarks: -
    ''' --- ------- -------- 
    Public NotInheritable Class TKSflgsystemAllg
        Implements ISimpleCloneable(Of TKSflgsystemAllg)

        ''' <summary>
        ''' Upper bounds 2 and 3 give a 3 by 4 grid of 12 Single values; the array is created here
        ''' at field level, so it already exists when the constructor runs.
        ''' </summary>
        Private m_eMaxFlBrHo(2, 3) As Single

        ''
        ' Minimal-Breite
        Public Property eMinBreite() As Single
        ''
        ' Minimal-Höhe
        Public Property eMinHoehe() As Single
        ''
        ' Grenzwinkel für Gehrungsverstärkung
        Public Property eGrzwinkelGehrung() As Single
        ''
        ' Maximale Maße für die Systembreite, Systemhöhe und das Gewicht des Flügels (20mm Gh.)
        Public Property eMaxFlBrHo() As Single(,)
            Get
                ' Returns the live 3 by 4 array; writing eMaxFlBrHo(1, 2) through it changes this
                ' instance directly.
                Return Me.m_eMaxFlBrHo
            End Get
            Set(value As Single(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only the total is compared, so any two-dimensional Single array of 12 elements
                ' passes, whether declared with bounds (2, 3) or (3, 2); anything else throws.
                If (Me.m_eMaxFlBrHo.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copies in row-major order into the existing storage, so the object keeps its own
                ' array and the caller's array stays separate.
                Array.Copy(value, Me.m_eMaxFlBrHo, value.Length)
            End Set
        End Property

        ''
        ' Aussenliegend öffnend
        Public Property bSystemAussenOeffnend() As Boolean
        ''
        ' Pointer auf Systemdiagramm in CAD/Glas Tab
        Public Property iSptr() As Short
        ''
        '  Duoflügel
        Public Property bDuoFlg() As Boolean
        ''
        ' Was?
        Public Property yWas() As Byte
        ''
        ' Flügel-System in Kurztext
        Private m_sKbez As String = String.Empty
        ''' <summary>
        ''' Text accessor; an unset value reads as String.Empty.
        ''' </summary>
        Public Property sKbez() As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property
        ''
        ' Flügel-System in Langtext
        Private m_sBez As String = String.Empty
        ''' <summary>
        ''' Text accessor for the long text, guarded the same way as sKbez.
        ''' </summary>
        Public Property sBez() As String
            Get
                Return Me.m_sBez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property
        ''
        ' Flügel-System online bestellbar ja / nein
        Private m_sOnline As String = String.Empty
        ''' <summary>
        ''' Free text, not a Boolean; any non-Nothing string is accepted.
        ''' </summary>
        Public Property sOnline() As String
            Get
                Return Me.m_sOnline
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sOnline = value
            End Set
        End Property

        'default ctor 
        Public Sub New()
            ' The getter gives Utility.Initialize the 12-element backing array with 0.0F as the
            ' fill value.
            Utility.Initialize(Of Single)(Me.eMaxFlBrHo, 0.0F)
        End Sub

        ''
        ' Klon erstellen
        Public Function Clone() As TKSflgsystemAllg Implements ISimpleCloneable(Of TKSflgsystemAllg).Clone
            ' The constructor has already allocated other's 12-element array, so the copy that
            ' follows needs no length check.
            Dim other As New TKSflgsystemAllg()
            other.eMinBreite = Me.eMinBreite
            other.eMinHoehe = Me.eMinHoehe
            other.eGrzwinkelGehrung = Me.eGrzwinkelGehrung
            'vector
            Array.Copy(Me.eMaxFlBrHo, other.eMaxFlBrHo, Me.eMaxFlBrHo.Length)

            ' Scalar members after the array are plain value copies.
            other.bSystemAussenOeffnend = Me.bSystemAussenOeffnend
            other.iSptr = Me.iSptr
            other.bDuoFlg = Me.bDuoFlg
            other.yWas = Me.yWas
            ' Strings are copied through their setters, which cannot throw because the source
            ' values are never Nothing.
            other.sKbez = Me.sKbez
            other.sBez = Me.sBez
            other.sOnline = Me.sOnline
            ' Single values are copied by value, so the clone's limits array does not alias this
            ' instance.
            Return other
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSflgsystemDiagramm"
    ''' --- ------- -------- 
    ''' Summary: Fenster-Flügel-System (1)
    ''' --- ------- -------- 
    ''' Remarks: -
    ''' --- ------- -------- 
    Public NotInheritable Class TKSflgsystemDiagramm
        Implements ISimpleCloneable(Of TKSflgsystemDiagramm)

        ''
        ' Was?
        Public Property iWas() As Short
        ''
        ' Pointer auf Systemdiagramm in CAD/Glas Tab
        Public Property iPtr() As Short
        ''
        ' Fenster-System
        Private m_sFlgSystem As String = String.Empty
        ''' <summary>
        ''' Text accessor; initialised to String.Empty and never Nothing.
        ''' </summary>
        Public Property sFlgSystem() As String
            Get
                Return Me.m_sFlgSystem
            End Get
            Set(value As String)
                ' Refusing Nothing keeps the object initialiser in Clone from throwing.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sFlgSystem = value
            End Set
        End Property

        ''
        ' Klon erstellen
        Public Function Clone() As TKSflgsystemDiagramm Implements ISimpleCloneable(Of TKSflgsystemDiagramm).Clone
            ' Two Short values and one immutable string make up the record, so the copy is fully
            ' independent.
            Return New TKSflgsystemDiagramm With {.iWas = Me.iWas, .iPtr = Me.iPtr, .sFlgSystem = Me.sFlgSystem}
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSflgdiagramm"
    ''' --- ------- -------- 
    ''' Summary: Fenster-Flügel-Diagramm
    ''' --- ------- -------- 
    ''' Remarks: 
    ''' ORIGIN: Telbetra.Glass.Types.TKSflgdiagramm
    ''' --- ------- -------- 
    Public NotInheritable Class TKSflgdiagramm
        Implements ISimpleCloneable(Of TKSflgdiagramm)

        ''
        ' Maximale Breite des Diagramms
        Public Property eMaxBreite() As Single
        ''
        ' Maximale Höhe des Diagramms
        Public Property eMaxHoehe() As Single
        ''
        ' Faktor für die Breite der Glashalter beim Stulp
        Public Property eFaktorBreite() As Single
        ''
        ' Maximales Glasgewicht in [N]
        Public Property eMaxGlasGewicht() As Single
        ''
        ' IX ?
        Public Property eIx() As Single
        ''
        ' IY ?
        Public Property eIy() As Single
        ''
        ' Laufende Nummer des Diagramms
        Public Property iNr() As Short
        ''
        ' Nummer des zugehörenden Stulp- Diagramms
        Public Property iNrStulp() As Short
        ''
        ' Anzahl der Linienzüge des Diagramms
        Public Property iLanz() As Short
        ''
        ' Pointer auf den ersten Linienzug des Diagramms
        Public Property iLptr() As Short
        ''
        ' Anzahl der Glasdicken im Diagramm
        Public Property iDanz() As Short
        ''
        ' Pointer auf die erste Glasdicke des Diagramms
        Public Property iDptr() As Short
        ''
        ' einfache Glaslinien
        Public Property bEinfacheGlasLinien() As Boolean
        ''
        ' Kurzbezeichnung
        Private m_sKbez As String = String.Empty
        ''' <summary>
        ''' Text accessor; an unset value reads as String.Empty.
        ''' </summary>
        Public Property sKbez() As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property
        ''
        ' Bezeichnung
        Private m_sBez As String = String.Empty
        ''' <summary>
        ''' Text accessor, guarded the same way as sKbez.
        ''' </summary>
        Public Property sBez() As String
            Get
                Return Me.m_sBez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Has no comment of its own but follows the same rule as every other string field here:
        ''' starts as String.Empty.
        ''' </summary>
        Private m_sFlgProf As String = String.Empty
        ''' <summary>
        ''' Reads return the stored text; the setter below refuses Nothing.
        ''' </summary>
        Public Property sFlgProf() As String
            Get
                Return Me.m_sFlgProf
            End Get
            Set(value As String)
                ' Keeps m_sFlgProf non-Nothing so the initialiser in Clone can copy it unguarded.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sFlgProf = value
            End Set
        End Property

        ''
        ' Klon erstellen
        Public Function Clone() As TKSflgdiagramm Implements ISimpleCloneable(Of TKSflgdiagramm).Clone
            ' Copies all sixteen properties of the record in one initialiser; all are values or
            ' strings, so no state is shared between original and copy.
            Return New TKSflgdiagramm With {.eMaxBreite = Me.eMaxBreite, .eMaxHoehe = Me.eMaxHoehe, .eFaktorBreite = Me.eFaktorBreite, .eMaxGlasGewicht = Me.eMaxGlasGewicht, .eIx = Me.eIx, .eIy = Me.eIy, .iNr = Me.iNr, .iNrStulp = Me.iNrStulp, .iLanz = Me.iLanz, .iLptr = Me.iLptr, .iDanz = Me.iDanz, .iDptr = Me.iDptr, .bEinfacheGlasLinien = Me.bEinfacheGlasLinien, .sKbez = Me.sKbez, .sBez = Me.sBez, .sFlgProf = Me.sFlgProf}
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSflgdiagrammGlasdicken"
    ''' --- ------- -------- 
    ''' Summary: Fenster-Flügel-Diagramm (Glasdicken)
    ''' --- ------- -------- 
    ''' Remarks: 
    ''' ORIGIN: Telbetra.Glass.Types.TKSflgdiagrammGlasdicken
    ''' --- ------- -------- 
    Public NotInheritable Class TKSflgdiagrammGlasdicken
        Implements ISimpleCloneable(Of TKSflgdiagrammGlasdicken)

        ''
        ' Glasdicke
        Public Property eDicke() As Single
        ''
        ' Bemerkung
        Private m_sBem As String = String.Empty
        ''' <summary>
        ''' Text accessor; an unset value reads as String.Empty.
        ''' </summary>
        Public Property sBem() As String
            Get
                Return Me.m_sBem
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBem = value
            End Set
        End Property

        ''
        ' Klon erstellen
        Public Function Clone() As TKSflgdiagrammGlasdicken Implements ISimpleCloneable(Of TKSflgdiagrammGlasdicken).Clone
            ' A Single and an immutable string: the copy is independent of the original.
            Return New TKSflgdiagrammGlasdicken With {.eDicke = Me.eDicke, .sBem = Me.sBem}
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSflgdiagrammLinienzugAuswahl"
    ''' --- ------- -------- 
    ''' Summary: Fenster-Flügel-Diagramm (Auswahl)
    ''' --- ------- -------- 
    ''' Remarks:
    ''' ORIGIN: Telbetra.Glass.TKSflgdiagrammLinienzugAuswahl
    ''' --- ------- -------- 
    Public NotInheritable Class TKSflgdiagrammLinienzugAuswahl
        Implements ISimpleCloneable(Of TKSflgdiagrammLinienzugAuswahl)

        ''
        '  Technisches Kennzeichen
        Public Property iTechKenn() As Short
        ''
        ' Ausfuehrungs-Gruppe
        Private m_sAusfGrp As String = String.Empty
        ''' <summary>
        ''' Text accessor; initialised to String.Empty, never Nothing.
        ''' </summary>
        Public Property sAusfGrp() As String
            Get
                Return Me.m_sAusfGrp
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sAusfGrp = value
            End Set
        End Property

        ''
        ' Klon erstellen
        Public Function Clone() As TKSflgdiagrammLinienzugAuswahl Implements ISimpleCloneable(Of TKSflgdiagrammLinienzugAuswahl).Clone
            ' Copies both members; nothing mutable is shared.
            Return New TKSflgdiagrammLinienzugAuswahl With {.iTechKenn = Me.iTechKenn, .sAusfGrp = Me.sAusfGrp}
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSflgdiagrammLinienzug"
    ''' --- ------- -------- 
    ''' Summary: Linienzug für Fenster-Flügel-Diagramm
    ''' --- ------- -------- 
    ''' Remarks: 
    ''' ORIGIN: Telbetra.Glass.Types.TKSflgdiagrammLinienzug
    ''' --- ------- -------- 
    Public NotInheritable Class TKSflgdiagrammLinienzug
        Implements ISimpleCloneable(Of TKSflgdiagrammLinienzug)

        ''
        ' Maximale Glasdicke des Linienzuges
        Public Property eMaxGlasdicke() As Single
        ''
        ' Stulpfaktor für Mittellinien
        Public Property eStulpFaktor() As Single
        ''
        ' Verstärkung nicht berücksichtigen
        Public Property bOhneVerstaerkung() As Boolean
        ''
        ' Gehrungsverstärkung im Stulpbereich nicht berücksichtigen
        Public Property bOhneVerstaerkungStulp() As Boolean
        ''
        ' Linienartkennzeichen
        Public Property iArt() As Short
        ''
        ' verstärkungskennzeichen
        Public Property iVerst() As Short
        ''
        ' Falls mehrere Stufen
        Public Property iVerstStufe() As Short
        ''
        ' Anzahl der Achspunkte
        Public Property iAanz() As Short
        ''
        ' Pointer auf den ersten Achspunkt
        Public Property iAptr() As Short
        ''
        ' Anzahl der Linien
        Public Property iLanz() As Short
        ''
        ' Pointer auf die erste Linie
        Public Property iLptr() As Short
        ''
        ' Anzahl der Stulppunkte
        Public Property iSanz() As Short
        ''
        ' Pointer auf den ersten Stulppunkt
        Public Property iSptr() As Short
        ''
        ' Bezeichnung
        Private m_sBez As String = String.Empty
        ''' <summary>
        ''' Text accessor; an unset value reads as String.Empty.
        ''' </summary>
        Public Property sBez() As String
            Get
                Return Me.m_sBez
            End Get
            Set(value As String)
                ' Refusing Nothing keeps the initialiser in Clone from throwing on sBez.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property

        ''
        ' Klon erstellen
        Public Function Clone() As TKSflgdiagrammLinienzug Implements ISimpleCloneable(Of TKSflgdiagrammLinienzug).Clone
            ' Copies all fourteen properties, including the three count and index pairs
            ' (iAanz/iAptr, iLanz/iLptr, iSanz/iSptr), by value; the indexes are copied as
            ' numbers, so the clone refers to the same entries as the original.
            Return New TKSflgdiagrammLinienzug With {.eMaxGlasdicke = Me.eMaxGlasdicke, .eStulpFaktor = Me.eStulpFaktor, .bOhneVerstaerkung = Me.bOhneVerstaerkung, .bOhneVerstaerkungStulp = Me.bOhneVerstaerkungStulp, .iArt = Me.iArt, .iVerst = Me.iVerst, .iVerstStufe = Me.iVerstStufe, .iAanz = Me.iAanz, .iAptr = Me.iAptr, .iLanz = Me.iLanz, .iLptr = Me.iLptr, .iSanz = Me.iSanz, .iSptr = Me.iSptr, .sBez = Me.sBez}
        End Function
    End Class
#End Region

#Region "Telbetra.Construction.Types.TKSflgdiagrammLinienzugLinie"
    ''' --- ------- -------- 
    ''' Summary: Linienzug für Fenster-Flügel-Diagramm (Linien)
    ''' --- ------- -------- 
    ''' Remarks: 
    ''' ORIGIN: Telbetra.Glass.Types.TKSflgdiagrammLinienzugLinie
    ''' --- ------- -------- 
    Public NotInheritable Class TKSflgdiagrammLinienzugLinie
        Implements ISimpleCloneable(Of TKSflgdiagrammLinienzugLinie)
        ''
        ' Breite Anfangspunkt
        Public Property eBrVon() As Single
        ''
        ' Höhe Anfangspunkt
        Public Property eHoeVon() As Single
        ''
        ' Breite Endpunkt
        Public Property eBrBis() As Single
        ''
        ' Höhe Endpunkt
        Public Property eHoeBis() As Single

        ''
        ' Klon erstellen
        Public Function Clone() As TKSflgdiagrammLinienzugLinie Implements ISimpleCloneable(Of TKSflgdiagrammLinienzugLinie).Clone
            ' Four Single values, copied by value, so the clone is fully independent.
            Return New TKSflgdiagrammLinienzugLinie With {.eBrVon = Me.eBrVon, .eHoeVon = Me.eHoeVon, .eBrBis = Me.eBrBis, .eHoeBis = Me.eHoeBis}
        End Function
    End Class
#End Region


End Namespace
