' Holds one profile-execution record as plain scalar fields plus fixed-size arrays of Single,
' Short, Boolean and String, and does nothing beyond storing and copying them. The declarations
' create the arrays, and the constructor fills them with defaults through Utility.Initialize
' before any caller sees them. Each array property returns the live array from its getter. Its
' setter rejects Nothing and wrong lengths and copies the values in, so an array field keeps its
' identity and size for the object's whole life. Clone depends on that: it creates a fresh
' instance and copies every field into that instance's own arrays.
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports System.Diagnostics.CodeAnalysis

Namespace Types
    ''' <summary>
    ''' Repräsentiert eine Profilausführung.
    ''' </summary>
    Public NotInheritable Class TKSausfuehrungProfil
        Implements ISimpleCloneable(Of TKSausfuehrungProfil)

        ''' <summary>Länge einer Stange</summary>
        Private m_eLgStange(2) As Single
        ''' <summary>Preis (Bestandspreis/Neupreis)</summary>
        Private m_ePreis(1) As Single
        ''' <summary>Rabatt pro Ausführung (Bestandsausführung/Ausführung)</summary>
        Private m_eRabatt(1) As Single
        ''' <summary>Verschnitt</summary>
        Private m_eVerschn As Single
        ''' <summary>Maßberechnung</summary>
        Private m_eMassLf As Single
        ''' <summary>Ausführungsnummer</summary>
        Private m_iAusfNr As Short
        ''' <summary>Beschichtungsart (Pulverbeschichtung oder Nassbeschichtung)</summary>
        Private m_iBeschichtArt As Short
        ''' <summary>Pointer auf Ausführung</summary>
        Private m_iPtrAusf As Short
        ''' <summary>
        ''' Ausführungsnummer laut Umlistung
        ''' </summary>
        Private m_iUmAusfNr As Short

        ''' <summary>
        ''' [0](0 bis 2) Rot, Grün, Blau Bestandsausführung
        ''' [1](0 bis 2) Rot, Grün, Blau Ausführung
        ''' </summary>
        Private m_iRGB(1, 2) As Short
        ''' <summary>
        ''' [0](0 bis 1) Bestandsausführung, Ausführung
        ''' </summary>
        Private m_bRGBda(1) As Boolean
        ''' <summary>
        ''' Technische Kennzeichnung
        ''' </summary>
        Private m_iTechKenn As Short
        ''' <summary>
        ''' Optikalle Kennzeichnung
        ''' </summary>
        Private m_iOptikalk As Short
        ''' <summary>
        ''' Doppelteilnummer
        ''' </summary>
        Private m_iDoppelteilNr As Short
        ''' <summary>
        ''' Bestellpointer auf Vergütungstabelle
        ''' </summary>
        Private m_iPtrVgTab As Short
        ''' <summary>
        ''' Bestellpointer auf Verstrebungstabelle
        ''' </summary>
        Private m_iPtrVsTab As Short
        ''' <summary>
        ''' Anzahl möglicher Stangen
        ''' </summary>
        Private m_iAnzLg As Short
        ''' <summary>
        ''' Pointer auf Stangenlänge
        ''' </summary>
        Private m_iPtrLg As Short
        ''' <summary>
        ''' Farbmerkmal (Dekorluft)
        ''' </summary>
        Private m_iFarbMerkmale As Short
        ''' <summary>
        ''' Verstärkung nach Kammer
        ''' </summary>
        Private m_bVerstaerkungNachKammmer As Boolean
        ''' <summary>
        ''' Wichtung für die Preisermittlung
        ''' </summary>
        Private m_iPreisberechnung As Short
        ''' <summary>
        ''' [0] (0 bis 1) 1-seitig Eloxal / 2-seitig Eloxal
        ''' </summary>
        Private m_bEloxal(1) As Boolean
        ''' <summary>
        ''' Steuerkode für: 
        ''' cBestellkodeEloxalBestand, 
        ''' cBestellkodeEloxalNeu, 
        ''' cBestellkodePulverBestandNI, 
        ''' cBestellkodePulverNeu
        ''' </summary>
        Private m_ySteuerkode As Byte
        ''' <summary>
        ''' Beschichtungsart
        ''' </summary>
        Private m_yBeschichtungsArt As Byte
        ''' <summary>
        ''' This field has no doc and no rule. Any Byte value from 0 to 255 is stored as given, and
        ''' Clone copies it next to yBeschichtungsArt.
        ''' </summary>
        Private m_yBeschichtung As Byte
        ''' <summary>
        ''' [0](0 bis 2) Bestandsfarbe, Farbe Neu NI, Farbe NI
        ''' </summary>
        Private m_sAusfText(2) As String
        ''' <summary>
        ''' [0](0 bis 2) Bestandsfarbe, Farbe Neu NI, Farbe NI
        ''' </summary>
        Private m_sAusfAttr(2) As String
        ''' <summary>
        ''' [0](0 bis 2) Bestandsfarbe, Farbe Neu NI, Farbe NI
        ''' </summary>
        Private m_sRalTon(2) As String
        ''' <summary>
        ''' [0](0 bis 2) Bestandsfarbe, Farbe Neu NI, Farbe NI
        ''' [1](0 bis 1) Palette/Bezeichnung
        ''' </summary>
        <SuppressMessage(
            "Microsoft.Performance",
            "CA1814:PrefereJaggedArraysOverMultidimensional",
            MessageId:="Reason=Natürliche Bildung der Werte."
        )> _
        Private m_sDruckTextPal(2, 1) As String
        ''' <summary> 
        ''' Farbmerkmal
        ''' </summary>
        Private m_sGrdKoerper As String = String.Empty
        ''' <summary>
        ''' Farbmerkmal (Dekorluft)
        ''' </summary>
        Private m_sGrdKoerperAttr As String = String.Empty
        ''' <summary>
        ''' Ausführungsgruppe
        ''' </summary>
        Private m_sAusfGrp As String = String.Empty
        ''' <summary>
        ''' Trennkennzeichen
        ''' </summary>
        Private m_sTrennKz As String = String.Empty
        ''' <summary>
        ''' Trennkennzeichen bei Umlistung
        ''' </summary>
        Private m_sUmlTrennKz As String = String.Empty
        ''' <summary>
        ''' [0](0 bis 1) Renovierungsgruppe, Schaukastengruppe
        ''' </summary>
        Private m_sPrGrp(1) As String
        ''' <summary>
        ''' Preisgruppe
        ''' </summary>
        Private m_sPrGrpPrf(3) As String
        ''' <summary>
        ''' [0](0 bis 2) Bestand, Neu, NI
        ''' </summary>
        Private m_sRabattGrp(1) As String
        ''' <summary>
        ''' Online Link
        ''' </summary>
        Private m_sOnline As String = String.Empty
        ''' <summary>
        ''' Bestellkode
        ''' </summary>
        Private m_sBestellkode As String = String.Empty
        ''' <summary>
        ''' Bestellkode der Oberfläche
        ''' </summary>
        Private m_sBestellkodeOberfl As String = String.Empty
        ''' <summary>
        ''' [0](0 bis 2) Verarbeitung, Bearbeitung, Oberfläche
        ''' </summary>
        Private m_sBestellkodeVar(2) As String
        ''' <summary>
        ''' Bestellnummer
        ''' </summary>
        Private m_sBestellNr As String = String.Empty
        ''' <summary>
        ''' [0](0 bis 1)
        ''' Palette
        ''' Ausfuehrruneung bzw. Kennung
        ''' </summary>
        Private m_sUmlAusfPal(1) As String
        ''' <summary>
        ''' [0](0 bis 1)
        ''' Palette
        ''' Ausfuehrruneung bzw. Kennung
        ''' </summary>
        Private m_sUmlAusfText(1) As String
        ''' <summary>
        ''' [0](0 bis 1)
        ''' RAL-Ton
        ''' </summary>
        Private m_sUmlRalTon(1) As String
        ''' <summary>
        ''' [0](0 bis 1)
        ''' Beschichter
        ''' </summary>
        Private m_sBeschichter(1) As String
        ''' <summary>
        ''' [0](0 bis 1)
        ''' Palette
        ''' </summary>
        Private m_sAusfPal(1) As String
        ''' <summary>
        ''' [0](0 bis 1)
        ''' Ausfuehrungsneuerung bzw. Kennung
        ''' </summary>
        Private m_sAusfVar(1) As String

        ''' <summary>
        ''' By the time this runs, every array already has its declared length. The calls here only
        ''' set element values and never resize. Clone relies on this constructor to give the copy
        ''' arrays of the same sizes as the original.
        ''' </summary>
        Public Sub New()
            ' Single, Short and Boolean arrays already start at 0.0F, 0 and False by language
            ' default, so these first six calls set the same values again explicitly.
            Utility.Initialize(Of Single)(Me.eLgStange, 0.0F)
            Utility.Initialize(Of Single)(Me.ePreis, 0.0F)
            Utility.Initialize(Of Single)(Me.eRabatt, 0.0F)
            Utility.Initialize(Of Short)(Me.iRGB, 0S)
            Utility.Initialize(Of Boolean)(Me.bRGBda, False)
            Utility.Initialize(Of Boolean)(Me.bEloxal, False)
            ' Unlike the numeric arrays, String arrays start with Nothing in every element.
            ' Passing String.Empty here is what gives a new record empty texts instead of Nothing.
            Utility.Initialize(Of String)(Me.sAusfText, String.Empty)
            Utility.Initialize(Of String)(Me.sAusfAttr, String.Empty)
            Utility.Initialize(Of String)(Me.sRalTon, String.Empty)
            ' sDruckTextPal is two-dimensional (3 by 2, six elements) and goes through the same
            ' Initialize call as the one-dimensional arrays.
            Utility.Initialize(Of String)(Me.sDruckTextPal, String.Empty)
            Utility.Initialize(Of String)(Me.sPrGrp, String.Empty)
            Utility.Initialize(Of String)(Me.sPrGrpPrf, String.Empty)
            Utility.Initialize(Of String)(Me.sRabattGrp, String.Empty)
            Utility.Initialize(Of String)(Me.sBestellkodeVar, String.Empty)
            Utility.Initialize(Of String)(Me.sUmlAusfPal, String.Empty)
            Utility.Initialize(Of String)(Me.sUmlAusfText, String.Empty)
            Utility.Initialize(Of String)(Me.sUmlRalTon, String.Empty)
            Utility.Initialize(Of String)(Me.sBeschichter, String.Empty)
            Utility.Initialize(Of String)(Me.sAusfPal, String.Empty)
            Utility.Initialize(Of String)(Me.sAusfVar, String.Empty)
        End Sub

        ''' <summary>
        ''' Holds three entries (upper bound 2). The getter returns the internal array itself, so a
        ''' caller writing eLgStange(1) = 6.0F changes this object directly and never passes through
        ''' the setter's checks.
        ''' </summary>
        Public Property eLgStange() As Single()
            Get
                Return Me.m_eLgStange
            End Get
            Set(ByVal value As Single())
                ' This check comes first because the length comparison below would otherwise fail
                ' with a NullReferenceException instead of a clear ArgumentNullException.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only an array of exactly three elements is accepted. A two-element array, for
                ' example, throws here and leaves the stored values untouched, since nothing has
                ' been copied yet.
                If (Me.m_eLgStange.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copies the values rather than storing the reference. The caller's array stays
                ' separate, so changing it afterwards does not reach this object, and the field
                ' keeps pointing at the same array.
                Array.Copy(value, Me.m_eLgStange, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries (upper bound 1) and follows the same pattern as eLgStange: the getter
        ''' returns the live array, the setter copies, and the same length rule applies.
        ''' </summary>
        Public Property ePreis() As Single()
            Get
                Return Me.m_ePreis
            End Get
            Set(ByVal value As Single())
                ' As in every array setter here, Nothing is rejected before the length is read.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_ePreis.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_ePreis, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries. A setter call with a longer array, for example three discounts, is
        ''' rejected rather than truncated.
        ''' </summary>
        Public Property eRabatt() As Single()
            Get
                Return Me.m_eRabatt
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_eRabatt.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eRabatt, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Scalar properties like this one store any value as given, with no range check, so
        ''' negative values or NaN pass through unchanged.
        ''' </summary>
        Public Property eVerschn() As Single
            Get
                Return Me.m_eVerschn
            End Get
            Set(ByVal value As Single)
                Me.m_eVerschn = value
            End Set
        End Property

        ''' <summary>
        ''' This class only stores the value and copies it in Clone; it never computes it.
        ''' </summary>
        Public Property eMassLf() As Single
            Get
                Return Me.m_eMassLf
            End Get
            Set(ByVal value As Single)
                Me.m_eMassLf = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given. Nothing here checks it against other records or against iUmAusfNr.
        ''' </summary>
        Public Property iAusfNr() As Short
            Get
                Return Me.m_iAusfNr
            End Get
            Set(ByVal value As Short)
                Me.m_iAusfNr = value
            End Set
        End Property

        Public Property iBeschichtArt() As Short
            Get
                Return Me.m_iBeschichtArt
            End Get
            Set(ByVal value As Short)
                Me.m_iBeschichtArt = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other Ptr fields, this is just a Short held for callers. This class never uses
        ''' it as an index and never checks its range.
        ''' </summary>
        Public Property iPtrAusf() As Short
            Get
                Return Me.m_iPtrAusf
            End Get
            Set(ByVal value As Short)
                Me.m_iPtrAusf = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given. Clone copies it along with the other numbers.
        ''' </summary>
        Public Property iUmAusfNr() As Short
            Get
                Return Me.m_iUmAusfNr
            End Get
            Set(ByVal value As Short)
                Me.m_iUmAusfNr = value
            End Set
        End Property

        ''' <summary>
        ''' Two rows by three columns, six elements in total. Length on a two-dimensional array is
        ''' the total count, so the setter checks only that count. A 3 by 2 array also passes and is
        ''' copied in row-major order. A one-dimensional array of six elements passes the check too,
        ''' but then Array.Copy throws a RankException because the ranks differ.
        ''' </summary>
        Public Property iRGB() As Short(,)
            Get
                Return Me.m_iRGB
            End Get
            Set(ByVal value As Short(,))
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_iRGB.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_iRGB, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds two flags. Nothing in this class links a flag to the matching row of iRGB; the two
        ''' are set and copied independently.
        ''' </summary>
        Public Property bRGBda() As Boolean()
            Get
                Return Me.m_bRGBda
            End Get
            Set(ByVal value As Boolean())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_bRGBda.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_bRGBda, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Stored as given. This class never interprets the value.
        ''' </summary>
        Public Property iTechKenn() As Short
            Get
                Return Me.m_iTechKenn
            End Get
            Set(ByVal value As Short)
                Me.m_iTechKenn = value
            End Set
        End Property

        Public Property iOptiKalk() As Short
            Get
                Return Me.m_iOptikalk
            End Get
            Set(ByVal value As Short)
                Me.m_iOptikalk = value
            End Set
        End Property

        Public Property iDoppelteilNr() As Short
            Get
                Return Me.m_iDoppelteilNr
            End Get
            Set(ByVal value As Short)
                Me.m_iDoppelteilNr = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given. No lookup in any table happens in this class.
        ''' </summary>
        Public Property iPtrVgTab() As Short
            Get
                Return Me.m_iPtrVgTab
            End Get
            Set(ByVal value As Short)
                Me.m_iPtrVgTab = value
            End Set
        End Property

        Public Property iPtrVsTab() As Short
            Get
                Return Me.m_iPtrVsTab
            End Get
            Set(ByVal value As Short)
                Me.m_iPtrVsTab = value
            End Set
        End Property

        ''' <summary>
        ''' This count is not tied to the length of eLgStange. That array always has three elements,
        ''' whatever count is stored here.
        ''' </summary>
        Public Property iAnzLg() As Short
            Get
                Return Me.m_iAnzLg
            End Get
            Set(ByVal value As Short)
                Me.m_iAnzLg = value
            End Set
        End Property

        ''' <summary>
        ''' Stored independently of eLgStange. No index check against that array is made.
        ''' </summary>
        Public Property iPtrLg() As Short
            Get
                Return Me.m_iPtrLg
            End Get
            Set(ByVal value As Short)
                Me.m_iPtrLg = value
            End Set
        End Property

        ''' <summary>
        ''' A Short kept apart from the string fields that carry similar doc text; setting one does
        ''' not change the other.
        ''' </summary>
        Public Property iFarbMerkmale() As Short
            Get
                Return Me.m_iFarbMerkmale
            End Get
            Set(ByVal value As Short)
                Me.m_iFarbMerkmale = value
            End Set
        End Property

        Public Property bVerstaerkungNachKammmer() As Boolean
            Get
                Return Me.m_bVerstaerkungNachKammmer
            End Get
            Set(ByVal value As Boolean)
                Me.m_bVerstaerkungNachKammmer = value
            End Set
        End Property

        Public Property iPreisberechnung() As Short
            Get
                Return Me.m_iPreisberechnung
            End Get
            Set(ByVal value As Short)
                Me.m_iPreisberechnung = value
            End Set
        End Property

        ''' <summary>
        ''' Holds two flags and uses the same copy-in setter as the other arrays. The getter again
        ''' exposes the live array.
        ''' </summary>
        Public Property bEloxal() As Boolean()
            Get
                Return Me.m_bEloxal
            End Get
            Set(ByVal value As Boolean())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_bEloxal.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_bEloxal, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' The Byte type limits values to 0 to 255; there is no further check.
        ''' </summary>
        Public Property ySteuerkode() As Byte
            Get
                Return Me.m_ySteuerkode
            End Get
            Set(ByVal value As Byte)
                Me.m_ySteuerkode = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from iBeschichtArt: the two fields are never synchronized here.
        ''' </summary>
        Public Property yBeschichtungsArt() As Byte
            Get
                Return Me.m_yBeschichtungsArt
            End Get
            Set(ByVal value As Byte)
                Me.m_yBeschichtungsArt = value
            End Set
        End Property

        Public Property yBeschichtung() As Byte
            Get
                Return Me.m_yBeschichtung
            End Get
            Set(ByVal value As Byte)
                Me.m_yBeschichtung = value
            End Set
        End Property

        ''' <summary>
        ''' Holds three entries. The setter checks the array but not its elements, so a Nothing
        ''' element in value is copied in as Nothing. The rule that scalar strings reject Nothing
        ''' does not reach into arrays.
        ''' </summary>
        Public Property sAusfText() As String()
            Get
                Return Me.m_sAusfText
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sAusfText.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sAusfText, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds three entries under the same rules as sAusfText.
        ''' </summary>
        Public Property sAusfAttr() As String()
            Get
                Return Me.m_sAusfAttr
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sAusfAttr.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sAusfAttr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds three entries under the same rules as sAusfText.
        ''' </summary>
        Public Property sRalTon() As String()
            Get
                Return Me.m_sRalTon
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sRalTon.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sRalTon, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Three rows by two columns, six elements. As with iRGB, only the total count is compared,
        ''' so any six-element two-dimensional String array is accepted.
        ''' </summary>
        <SuppressMessage(
            "Microsoft.Performance",
            "CA1814:PrefereJaggedArraysOverMultidimensional",
            MessageId:="Reason=Natürliche Bildung der Werte."
        )> _
        Public Property sDruckTextPal() As String(,)
            Get
                Return Me.m_sDruckTextPal
            End Get
            Set(ByVal value As String(,))
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sDruckTextPal.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sDruckTextPal, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Scalar strings start as String.Empty, their setters reject Nothing, and the private
        ''' field is written nowhere else, so these values are never Nothing. An empty string is
        ''' allowed.
        ''' </summary>
        Public Property sGrdKoerper() As String
            Get
                Return Me.m_sGrdKoerper
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sGrdKoerper = value
            End Set
        End Property

        ''' <summary>
        ''' Same Nothing rule as sGrdKoerper; the text content itself is not checked.
        ''' </summary>
        Public Property sGrdKoerperAttr() As String
            Get
                Return Me.m_sGrdKoerperAttr
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sGrdKoerperAttr = value
            End Set
        End Property

        ''' <summary>
        ''' Same Nothing rule; any text, including an empty one, is stored.
        ''' </summary>
        Public Property sAusfGrp() As String
            Get
                Return Me.m_sAusfGrp
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sAusfGrp = value
            End Set
        End Property

        Public Property sTrennKz() As String
            Get
                Return Me.m_sTrennKz
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sTrennKz = value
            End Set
        End Property

        Public Property sUmlTrennKz() As String
            Get
                Return Me.m_sUmlTrennKz
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sUmlTrennKz = value
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries. An empty array or one with three entries is rejected.
        ''' </summary>
        Public Property sPrGrp() As String()
            Get
                Return Me.m_sPrGrp
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sPrGrp.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sPrGrp, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds four entries (upper bound 3), the largest of the one-dimensional String arrays in
        ''' this class.
        ''' </summary>
        Public Property sPrGrpPrf() As String()
            Get
                Return Me.m_sPrGrpPrf
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sPrGrpPrf.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sPrGrpPrf, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Declared with upper bound 1, so it holds two entries, and the setter accepts only
        ''' two-element arrays.
        ''' </summary>
        Public Property sRabattGrp() As String()
            Get
                Return Me.m_sRabattGrp
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sRabattGrp.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sRabattGrp, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same Nothing check as the other scalar strings; the text's format is not checked.
        ''' </summary>
        Public Property sOnline() As String
            Get
                Return Me.m_sOnline
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sOnline = value
            End Set
        End Property

        ''' <summary>
        ''' Same Nothing rule; the code text is not parsed or validated.
        ''' </summary>
        Public Property sBestellkode() As String
            Get
                Return Me.m_sBestellkode
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBestellkode = value
            End Set
        End Property

        Public Property sBestellkodeOberfl() As String
            Get
                Return Me.m_sBestellkodeOberfl
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBestellkodeOberfl = value
            End Set
        End Property

        ''' <summary>
        ''' Holds three entries (upper bound 2).
        ''' </summary>
        Public Property sBestellkodeVar() As String()
            Get
                Return Me.m_sBestellkodeVar
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sBestellkodeVar.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sBestellkodeVar, value.Length)
            End Set
        End Property

        Public Property sBestellNr() As String
            Get
                Return Me.m_sBestellNr
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBestellNr = value
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries. The attribute only silences a naming rule and has no effect at run
        ''' time.
        ''' </summary>
        <SuppressMessage(
            "Microsoft.Naming",
            "CA1702:CompoundWordsShouldBeCasedCorrectly",
            MessageId:="UmlAusf",
            Justification:="FxCop beachtet nicht korrekt die Schreibweise von Akronymen. UmlAusfText muss so geschrieben werden."
        )> _
        Public Property sUmlAusfPal() As String()
            Get
                Return Me.m_sUmlAusfPal
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sUmlAusfPal.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sUmlAusfPal, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries with the same length rule as sUmlAusfPal.
        ''' </summary>
        <SuppressMessage(
            "Microsoft.Naming",
            "CA1702:CompoundWordsShouldBeCasedCorrectly",
            MessageId:="UmlAusf",
            Justification:="FxCop beachtet nicht korrekt die Schreibweise von Akronymen. UmlAusfText muss so geschrieben werden."
        )> _
        Public Property sUmlAusfText() As String()
            Get
                Return Me.m_sUmlAusfText
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sUmlAusfText.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sUmlAusfText, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries, like the other Uml arrays.
        ''' </summary>
        Public Property sUmlRalTon() As String()
            Get
                Return Me.m_sUmlRalTon
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sUmlRalTon.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sUmlRalTon, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries; the same length rule applies.
        ''' </summary>
        Public Property sBeschichter() As String()
            Get
                Return Me.m_sBeschichter
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sBeschichter.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sBeschichter, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries.
        ''' </summary>
        Public Property sAusfPal() As String()
            Get
                Return Me.m_sAusfPal
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sAusfPal.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sAusfPal, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Holds two entries; this is the last of the arrays that Clone copies.
        ''' </summary>
        Public Property sAusfVar() As String()
            Get
                Return Me.m_sAusfVar
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sAusfVar.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sAusfVar, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' The copy of the numeric and Boolean arrays is independent, because Array.Copy copies
        ''' their values into the new instance's arrays. The scalar fields are value types or
        ''' immutable strings, so copying their references is enough: neither record can change the
        ''' other's text through them.
        ''' </summary>
        Public Function Clone() As TKSausfuehrungProfil Implements ISimpleCloneable(Of TKSausfuehrungProfil).Clone
            ' The new instance's constructor has already created its arrays with the same declared
            ' lengths. That is why the copies below can use Me's lengths for both sides without a
            ' check.
            Dim kopie As New TKSausfuehrungProfil
            ' The getter on kopie returns kopie's own array, so Array.Copy writes straight into
            ' the copy's field rather than into a temporary.
            Array.Copy(Me.eLgStange, kopie.eLgStange, Me.eLgStange.Length)
            Array.Copy(Me.ePreis, kopie.ePreis, Me.ePreis.Length)
            Array.Copy(Me.eRabatt, kopie.eRabatt, Me.eRabatt.Length)
            kopie.eVerschn = Me.eVerschn
            kopie.eMassLf = Me.eMassLf
            kopie.iAusfNr = Me.iAusfNr
            kopie.iBeschichtArt = Me.iBeschichtArt
            kopie.iPtrAusf = Me.iPtrAusf
            kopie.iAnzLg = Me.iAnzLg
            kopie.iPtrLg = Me.iPtrLg
            kopie.iUmAusfNr = Me.iUmAusfNr
            ' Copies all six elements of the 2 by 3 array in row-major order. Both arrays have the
            ' same shape, so each element lands at the same index.
            Array.Copy(Me.iRGB, kopie.iRGB, Me.iRGB.Length)
            Array.Copy(Me.bRGBda, kopie.bRGBda, Me.bRGBda.Length)
            kopie.iTechKenn = Me.iTechKenn
            kopie.iOptiKalk = Me.iOptiKalk
            kopie.iDoppelteilNr = Me.iDoppelteilNr
            kopie.iPtrVgTab = Me.iPtrVgTab
            kopie.iPtrVsTab = Me.iPtrVsTab
            kopie.iFarbMerkmale = Me.iFarbMerkmale
            kopie.bVerstaerkungNachKammmer = Me.bVerstaerkungNachKammmer
            kopie.iPreisberechnung = Me.iPreisberechnung
            Array.Copy(Me.bEloxal, kopie.bEloxal, Me.bEloxal.Length)
            kopie.ySteuerkode = Me.ySteuerkode
            kopie.yBeschichtungsArt = Me.yBeschichtungsArt
            kopie.yBeschichtung = Me.yBeschichtung
            ' The String arrays go through Utility.Clone with a source and a target. The target is
            ' kopie's own array from its getter, already filled with String.Empty by the
            ' constructor.
            Utility.Clone(Me.sAusfText, kopie.sAusfText)
            Utility.Clone(Me.sAusfAttr, kopie.sAusfAttr)
            Utility.Clone(Me.sRalTon, kopie.sRalTon)
            Utility.Clone(Me.sDruckTextPal, kopie.sDruckTextPal)
            ' This assignment passes through the setter, which rejects Nothing. The source field
            ' can never be Nothing, so it cannot throw.
            kopie.sGrdKoerper = Me.sGrdKoerper
            kopie.sGrdKoerperAttr = Me.sGrdKoerperAttr
            kopie.sAusfGrp = Me.sAusfGrp
            kopie.sTrennKz = Me.sTrennKz
            kopie.sUmlTrennKz = Me.sUmlTrennKz
            Utility.Clone(Me.sPrGrp, kopie.sPrGrp)
            Utility.Clone(Me.sPrGrpPrf, kopie.sPrGrpPrf)
            Utility.Clone(Me.sRabattGrp, kopie.sRabattGrp)
            kopie.sOnline = Me.sOnline
            kopie.sBestellkode = Me.sBestellkode
            kopie.sBestellkodeOberfl = Me.sBestellkodeOberfl
            Utility.Clone(Me.sBestellkodeVar, kopie.sBestellkodeVar)
            kopie.sBestellNr = Me.sBestellNr
            Utility.Clone(Me.sUmlAusfPal, kopie.sUmlAusfPal)
            Utility.Clone(Me.sUmlAusfText, kopie.sUmlAusfText)
            Utility.Clone(Me.sUmlRalTon, kopie.sUmlRalTon)
            Utility.Clone(Me.sBeschichter, kopie.sBeschichter)
            Utility.Clone(Me.sAusfPal, kopie.sAusfPal)
            Utility.Clone(Me.sAusfVar, kopie.sAusfVar)
            ' Every array the copy holds belongs to its own instance, and any write through its
            ' setters copies into those same arrays.
            Return kopie
        End Function
    End Class
End Namespace
