' Holds a fixed-layout record of user settings for the construction editor and converts it to and
' from a byte array. Deserialize, SizeOf and Serialize all walk the same hard-coded field order.
' The byte-array constructor passes its input straight to Deserialize. Serialize sizes an
' ArchiveStream from SizeOf, writes the fields in that order, then mirrors the two inch settings
' into a per-user ini file. Array and fixed-string members keep the sizes given by their
' initializers, and their setters reject other lengths. Clone builds a fresh instance and copies
' every member into it.
Imports System.IO
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
''' Records carry no header, tag or length before the fields, so a member added here must be handled
''' at the same relative position in Deserialize, SizeOf and Serialize, and also copied in Clone.
''' Otherwise every later field of a stored record is read from the wrong place.
''' </summary>
Public NotInheritable Class BenutzerDaten
    Implements ISimpleCloneable(Of BenutzerDaten)
    Implements ITransformable

    ''' <summary>
    ''' Field and property initializers have already run when this body starts, so the CAD flags
    ''' hold their declared defaults. The two arrays already exist with their fixed sizes, and the
    ''' flag array is passed to Utility.Initialize together with False.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(Me.bShowBem, False)
        Utility.Initialize(Me.tFarbe)
    End Sub

    ''' <summary>
    ''' Initializers run before Deserialize, so the arrays and fixed strings already have their
    ''' sizes. The flags read through DeserializeBoolWithDefault also start from their declared
    ''' values. Utility.Initialize is not called on this path; the members get their contents from
    ''' Deserialize.
    ''' </summary>
    Public Sub New(transformation As Byte())
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' These five flags open the stored record, in this order.
    ''' </summary>
    Public Property bKurzHilfe As Boolean
    Public Property bKurzText As Boolean
    Public Property bBemFontSmall As Boolean
    Public Property bGefuellteProfile As Boolean
    Public Property bTitelFarbe As Boolean

    ''' <summary>
    ''' Six flags, indices 0 to 5; the array object itself is created once and never replaced.
    ''' </summary>
    Private m_bShowBem As Boolean() = New Boolean(5) {}
    Public Property bShowBem As Boolean()
        Get
            ' Returns the backing array itself, so a caller who changes an element changes this
            ' instance directly.
            Return m_bShowBem
        End Get
        Set(value As Boolean())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' A different length is refused, so the member keeps the size that SizeOf and the
            ' stream methods rely on; for example, assigning a five-element array throws.
            If m_bShowBem.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Copies the elements into the existing array rather than storing value, so later
            ' edits to the caller's array do not reach this instance.
            Array.Copy(value, m_bShowBem, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Thirty colour entries, indices 0 to 29, stored as one block between bShowBem and
    ''' iOptionenFeld.
    ''' </summary>
    Private m_tFarbe As Grundfarbe() = New Grundfarbe(29) {}
    Public Property tFarbe As Grundfarbe()
        Get
            ' The live backing array is handed out here as well, so element changes by callers go
            ' straight into this instance.
            Return m_tFarbe
        End Get
        Set(value As Grundfarbe())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_tFarbe.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Element copy into the instance's own array, as in the bShowBem setter.
            Array.Copy(value, m_tFarbe, value.Length)
        End Set
    End Property

    Public Property iOptionenFeld As Short
    Public Property iOptionenFibFeld As Short
    Public Property iOptionenSeite As Short

    ''' <summary>
    ''' Fixed string created with 3; its length is checked by the setter and stays part of the
    ''' record layout.
    ''' </summary>
    Private m_sKunstEinlAnschluss As FixedString = New FixedString(3)
    Public Property sKunstEinlAnschluss As FixedString
        Get
            Return m_sKunstEinlAnschluss
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Compares against the length of the current value, which comes from the initializer
            ' or from a previous assignment of the same length.
            If m_sKunstEinlAnschluss.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Unlike the array setters, this keeps the caller's object itself, so both sides share
            ' it afterwards; Clone hands in a copy to avoid that sharing.
            m_sKunstEinlAnschluss = value
        End Set
    End Property

    Private m_sKunstAufdAnschluss As FixedString = New FixedString(3)
    Public Property sKunstAufdAnschluss As FixedString
        Get
            Return m_sKunstAufdAnschluss
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sKunstAufdAnschluss.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            m_sKunstAufdAnschluss = value
        End Set
    End Property

    Public Property iVarianteF1Koppeln As Short
    Public Property iVarianteF1Formen As Short
    Public Property iVarianteF1Beschlag As Short
    Public Property iVarianteF1Laengsprofil As Short
    Public Property iVarianteF1Fuellung As Short

    ''' <summary>
    ''' Fixed string created with 7; the setter below rejects any other length in the same way.
    ''' </summary>
    Private m_sEinlegerfolgeRechteck As FixedString = New FixedString(7)
    Public Property sEinlegerfolgeRechteck As FixedString
        Get
            Return m_sEinlegerfolgeRechteck
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sEinlegerfolgeRechteck.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            m_sEinlegerfolgeRechteck = value
        End Set
    End Property

    Private m_sAufdopplungfolgeRechteck As FixedString = New FixedString(7)
    Public Property sAufdopplungfolgeRechteck As FixedString
        Get
            Return m_sAufdopplungfolgeRechteck
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sAufdopplungfolgeRechteck.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            m_sAufdopplungfolgeRechteck = value
        End Set
    End Property

    Public Property iEinlegerAufbau As Short
    Public Property iAufdopplungAufbau As Short
    Public Property bBemassungMitOk As Boolean
    Public Property iFormTop As Short
    Public Property iFormLeft As Short
    Public Property lBildpixelX As Integer
    Public Property lBildpixelY As Integer
    Public Property iOptGlasStandard As Short
    Public Property iOptGlasSandwich As Short
    Public Property iOptGlasPaket As Short
    Public Property iVarianteF1Sprossen As Short

    ''' <summary>
    ''' The first of four fixed strings created with 1 that sit back to back in the record:
    ''' sBldProfArtH, sBldProfArtK, sFlgProfArtH, sFlgProfArtK.
    ''' </summary>
    Private m_sBldProfArtH As FixedString = New FixedString(1)
    Public Property sBldProfArtH As FixedString
        Get
            Return m_sBldProfArtH
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sBldProfArtH.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            m_sBldProfArtH = value
        End Set
    End Property

    Private m_sBldProfArtK As FixedString = New FixedString(1)
    Public Property sBldProfArtK As FixedString
        Get
            Return m_sBldProfArtK
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sBldProfArtK.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            m_sBldProfArtK = value
        End Set
    End Property

    Private m_sFlgProfArtH As FixedString = New FixedString(1)
    Public Property sFlgProfArtH As FixedString
        Get
            Return m_sFlgProfArtH
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sFlgProfArtH.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            m_sFlgProfArtH = value
        End Set
    End Property

    Private m_sFlgProfArtK As FixedString = New FixedString(1)
    Public Property sFlgProfArtK As FixedString
        Get
            Return m_sFlgProfArtK
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sFlgProfArtK.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            m_sFlgProfArtK = value
        End Set
    End Property

    ''' <summary>
    ''' Plain Short and Boolean members from here onward are serialized one by one in declaration
    ''' order.
    ''' </summary>
    Public Property bVermassungUmr As Boolean
    Public Property iMassHilfspunkt As Short
    Public Property iWinkelBezug As Short       ' Winkel bemassen: Bezugspunkt: true=Innenflaeche, false=Rahmenmitte
    Public Property iVarianteF1Handelstyp As Short      ' voreingestellter Handelstyp einer Konstruktion
    Public Property bSprosseCmdGrafisch As Boolean  'true=Sprosse fix parallel zum Rahmen, false=Sprosse Winkel frei gezeichnet
    Public Property bSprosseF1KombiEin As Boolean   ' true=Direktansicht Sprosse, false=Kombiansicht Sprosse
    Public Property iSprBemBezug As Short      'Einzelsprossenfeld bemaßen: 1=Mittellinie, 2=rechte (untere) Kante , 3=linke (obere) Kante
    Public Property iSprBemRichtung As Short      'Einzelsprossenfeld bemaßen:1=von unten links zeichnen, 0=von oben rechts
    Public Property iAnzNachkomma As Short      ' Anzahl Nachkommastellen für Bemaßung
    Public Property iAnzeigeStatus As Short      'Anzeigemodus Ecken in der Farbe des Kantenvometforms 1=immer anzeigen, 2=nie anzeigen (Startcomment)
    Public Property iF1AnzeigePanzerBed As Short      'Anzeigemodus "Panzerung"  1=Label mit Text "gepanzert", 2=Schraffur
    Public Property bKeineFeldNr600 As Boolean  ' true=Fabrikationsnummer im Feld nicht automatisch auf 600 hochzählen
    Public Property bKeineAutomatikEinzel As Boolean    ' true=keine automatische Aufteilung einer einkommenden Datenliste in ihre Einzelfelder
    Public Property iAnzeigeSprGlas As Short    ' 1=Glas abziehen, 0=Sprosse nicht im Umriss
    Public Property bSetzeEinzelSprMitOk As Boolean     ' true=stellt Einzelsprossen-Bemassungsmodus nach erfassen immer wieder auf Aus
    ''' <summary>
    ''' Single values; their stored size comes from Utility.SizeOf for a Single, like every other
    ''' member.
    ''' </summary>
    Public Property eFormWidth As Single
    Public Property eFormHeight As Single
    Public Property iLetzeFarbe As Short    'Letzte Farben, welche via Menü geändert wurden
    Public Property iKlickAbstand As Short    ' Anfangsabstand für die Sprossenpositionierung nach Klick wiederherstellen
    Public Property iAnzeigeKanteRahmen As Short    ' Kante des Rahmens farbig anzeigen
    Public Property iUmrissStart As Short    ' 0-links oben, 1-links unten, 2-rechts oben, 3-rechts unten, 4-links oben Tür"
    Public Property iFarbeSandwich As Short

    ''' <summary>
    ''' Only null is rejected by the setter, because no length is compared for a Byte32.
    ''' </summary>
    Private m_sPicMassFont As New Byte32    'alte Id-Schlüssel (in alten W.FRM nur Byte32)
    Public Property sPicMassFont As Byte32
        Get
            Return m_sPicMassFont
        End Get
        Set(value As Byte32)
            ' Assigning Nothing throws before the field changes, so the getter never returns
            ' Nothing.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sPicMassFont = value
        End Set
    End Property

    ''' <summary>
    ''' A single byte stored between sPicMassFont and iPicMassFontSize. Deserialize, Clone and
    ''' Serialize carry it like any other member.
    ''' </summary>
    Public Property yFiller As Byte
    Public Property iPicMassFontSize As Short
    Public Property bPicMassFontBold As Boolean
    Public Property bFormMaximized As Boolean     ' FormWindowState maximized

    Public Property bF1GlasSortiert As Boolean     'true=3. und 4. Glas immer sortiert einsetzen
    Public Property iUebDetailAnzeige As Short     ' Anzeige von Detailangaben im Übersichtsformular
    Public Property iUebDetailKantenLg As Short     ' kürzeste Kantenlänge in Detailangaben im Übersichtsformular
    Public Property iAnzahlHilfeZeilen As Short     ' Anzahl Zeilen in der zweizeiligen Hilfe

    Public Property iOptGlasVermZoomFeld As Short     '0 = Zoomen aus,   kein Scrollbalken; 1 = Neuzeichnen, mit Scrollbalken; 2 = mit Vermessungsglas
    Public Property bKeyNumerisch As Boolean     '(Edit.Tag nicht zu, falsch FIB-Beschriftung) Tastaturlayout: True: numerisch falls Textfeld   /  False : normal, oberste Reihe  123456
    Public Property bUebLayerAusblenden As Boolean     ' Übersichtsbild: ganzer Layer ein-/ausblenden, wenn Strg.rechte Maust.
    Public Property iUebChkLayer As Short      ' Übersichtsbild: aktuell benutzter Layer
    Public Property bOhneZugabe As Boolean     ' Übersichtsbild: Flächenberechnung Profilumriss ohne Zugabe
    Public Property bFuellungAusStammdaten As Boolean     'Ausschreibung Aufbautext lesen bei Stammdaten (True); Function Fuellung wird auch in j_str verwendet
    Public Property bStatusBeschlagBeiEnde As Boolean     'ob "Status Beschlag" als Beginnzeichen gesetzt werden soll
    Public Property bStatusFalzwechsel As Boolean     'ob "Status Falzwechsel" als Beginnzeichen gesetzt werden soll
    Public Property bStulpEinzelMarkieren As Boolean     ' True= immer nur einen Stulp markieren

    ''' <summary>
    ''' Four flags, indices 0 to 3, stored as one block right before bAnsichtAlsVonAussenErfasst.
    ''' </summary>
    Private m_bAnsichtAussen As Boolean() = New Boolean(3) {}
    Public Property bAnsichtAussen As Boolean()
        Get
            Return m_bAnsichtAussen
        End Get
        Set(value As Boolean())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_bAnsichtAussen.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Same element copy and length rule as bShowBem.
            Array.Copy(value, m_bAnsichtAussen, value.Length)
        End Set
    End Property

    Public Property bAnsichtAlsVonAussenErfasst As Boolean
    'ab hier wieder Stream
    Private m_sPicMassFont32 As New Byte32S    'neue Id-Schlüssel (in neuen W.SDB nur Byte32S)
    Public Property sPicMassFont32 As Byte32S
        Get
            Return m_sPicMassFont32
        End Get
        Set(value As Byte32S)
            ' Null check only, as for sPicMassFont.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sPicMassFont32 = value
        End Set
    End Property

    Public Property bDrucktexteF1 As Boolean     ' True: in LASER-Druck Texte verwenden

    ''' <summary>
    ''' WriteReadableIni reads this backing field directly rather than going through the property.
    ''' </summary>
    Private m_bMassAnzeigeInInch As Boolean     'maszeinheit: true: inch, false: mm
    Public Property bMassAnzeigeInInch As Boolean
        Get
            Return m_bMassAnzeigeInInch
        End Get
        Set(value As Boolean)
            m_bMassAnzeigeInInch = value
        End Set
    End Property

    Public Property iVarianteF1FormenGebilde As Short     ' Fenster-/Türformen verfügbar
    ''' <summary>
    ''' Starts as True on every new instance. When Deserialize reads the marker 32 for this flag, it
    ''' passes True as the default.
    ''' </summary>
    Public Property bRibbonNurEnabledCommandsSichtbar As Boolean = True     ' Nur aktivierte Befehle sind sichtbar
    ''' <summary>
    ''' Has no initializer, so a fresh instance holds False, while Deserialize maps a stored 32 to
    ''' True for this flag.
    ''' </summary>
    Public Property bEntwurfListe As Boolean
    Public Property bCADToolbarSichtbarOben As Boolean = True     ' in Zeichenmaske: Toolbar oben anzeigen
    ''' <summary>
    ''' This flag and the three after it start as False; for each of them, a stored 32 also yields
    ''' False.
    ''' </summary>
    Public Property bCADToolbarSichtbarLinks As Boolean = False     ' in Zeichenmaske: Toolbar links anzeigen
    Public Property bCADToolbarSichtbarUnten As Boolean = False     ' in Zeichenmaske: Toolbar unten anzeigen
    Public Property bCADAuswertungIntegriert As Boolean = False     ' in Zeichenmaske: Auswertung  integriert (im Zeichenblatt)
    Public Property bCADScrollbars As Boolean = False     ' in Zeichenmaske: Scrollbars   anzeigen

    ''' <summary>
    ''' WriteReadableIni also reads this backing field directly.
    ''' </summary>
    Private m_bInchWithFoot As Boolean = False     ' Inch mit foot-Format als Maßeinheit  Beispiel: 2'3" (6), wie im amerikanischen Bauwesen üblich  (false = nur inch, Beispiele: 2"3/4)
    Public Property bInchWithFoot As Boolean
        Get
            Return m_bInchWithFoot
        End Get
        Set(value As Boolean)
            m_bInchWithFoot = value
        End Set
    End Property

    ''' <summary>
    ''' The last flag read through DeserializeBoolWithDefault, with True as its default.
    ''' </summary>
    Public Property bCADClickFocusInsEingabefeld As Boolean = True     ' mit Mausklick in ein Eingabefeld (Ribbonfeld) den Cursor ins Feld setzen


    ''' <summary>
    ''' Read with the plain Utility.Deserialize rather than the default-aware reader, although it
    ''' sits among the newer members.
    ''' </summary>
    Public Property bAnsichtAussenAluPlus As Boolean

    ''' <summary>
    ''' noch frei
    ''' </summary>
    Private m_sFrei As New FixedString(125)
    ''' <summary>
    ''' Fixed string created with 125 and kept as the last member of the record. The setter requires
    ''' the same length as the current value.
    ''' </summary>
    Public Property sFrei As FixedString
        Get
            Return m_sFrei
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sFrei.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            m_sFrei = value
        End Set
    End Property

    ''' <summary>
    ''' Decodes one flag from the stream. A first byte of 0 gives False, 32 gives pbDefault, and any
    ''' other value gives True. For example, 32 with pbDefault False yields False, 7 yields True and
    ''' 0 yields False. A second Byte read follows whose value is ignored, so each call takes two
    ''' Byte reads from the stream.
    ''' </summary>
    Public Function DeserializeBoolWithDefault(ptStream As ArchiveStream, pbDefault As Boolean) As Boolean
        Dim bValue As Byte = 0
        Utility.Deserialize(ptStream, bValue)
        Dim bWert As Boolean
        ' The marker value 32, named as default in the comment at the start of the newer fields in
        ' Deserialize, returns the caller-supplied default.
        If bValue = 32 Then
            bWert = pbDefault
        ElseIf bValue = 0 Then
            bWert = False
        Else
            bWert = True
        End If
        ' Overwrites bValue after bWert is fixed, so only the first byte decides the result; the
        ' read only moves the stream position on.
        Utility.Deserialize(ptStream, bValue)
        Return bWert
    End Function

#Region "ITransformable"
    ''' <summary>
    ''' Reported through ITransformable and fixed at 1; neither Serialize nor Deserialize writes or
    ''' checks a version in the byte stream.
    ''' </summary>
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return 1
        End Get
    End Property

    Private Const s_Version As Integer = 1
    ''' <summary>
    ''' Deserializes the object from byte array.
    ''' </summary>
    ''' <param name="transformation">Byte array containing the transformation</param>
    ''' <see cref="ITransformable.Deserialize"></see>
    Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
        ' The stream reads from the given array. If a read throws, the members read before the
        ' failure keep their new values, the rest keep their old ones, and the Finally block still
        ' closes the stream.
        Dim stream As New ArchiveStream(transformation)
        Try
            ' Each call advances the shared stream position, so the order here must match
            ' Serialize and SizeOf line for line. Swapping two lines shifts every later field.
            Utility.Deserialize(stream, Me.bKurzHilfe)
            Utility.Deserialize(stream, Me.bKurzText)
            Utility.Deserialize(stream, Me.bBemFontSmall)
            Utility.Deserialize(stream, Me.bGefuellteProfile)
            Utility.Deserialize(stream, Me.bTitelFarbe)
            ' Passes the instance's own fixed-size arrays, the six flags here and the thirty
            ' colours next, created by the initializers.
            Utility.Deserialize(stream, Me.bShowBem)
            Utility.Deserialize(stream, Me.tFarbe)
            Utility.Deserialize(stream, Me.iOptionenFeld)
            Utility.Deserialize(stream, Me.iOptionenFibFeld)
            Utility.Deserialize(stream, Me.iOptionenSeite)
            ' The fixed strings are read into the objects held by the instance, with the sizes set
            ' by their initializers.
            Utility.Deserialize(stream, Me.sKunstEinlAnschluss)
            Utility.Deserialize(stream, Me.sKunstAufdAnschluss)
            Utility.Deserialize(stream, Me.iVarianteF1Koppeln)
            Utility.Deserialize(stream, Me.iVarianteF1Formen)
            Utility.Deserialize(stream, Me.iVarianteF1Beschlag)
            Utility.Deserialize(stream, Me.iVarianteF1Laengsprofil)
            Utility.Deserialize(stream, Me.iVarianteF1Fuellung)
            Utility.Deserialize(stream, Me.sEinlegerfolgeRechteck)
            Utility.Deserialize(stream, Me.sAufdopplungfolgeRechteck)
            Utility.Deserialize(stream, Me.iEinlegerAufbau)
            Utility.Deserialize(stream, Me.iAufdopplungAufbau)
            Utility.Deserialize(stream, Me.bBemassungMitOk)
            Utility.Deserialize(stream, Me.iFormTop)
            Utility.Deserialize(stream, Me.iFormLeft)
            ' Integer members, unlike the Short members around them.
            Utility.Deserialize(stream, Me.lBildpixelX)
            Utility.Deserialize(stream, Me.lBildpixelY)
            Utility.Deserialize(stream, Me.iOptGlasStandard)
            Utility.Deserialize(stream, Me.iOptGlasSandwich)
            Utility.Deserialize(stream, Me.iOptGlasPaket)
            Utility.Deserialize(stream, Me.iVarianteF1Sprossen)
            Utility.Deserialize(stream, Me.sBldProfArtH)
            Utility.Deserialize(stream, Me.sBldProfArtK)
            Utility.Deserialize(stream, Me.sFlgProfArtH)
            Utility.Deserialize(stream, Me.sFlgProfArtK)
            Utility.Deserialize(stream, Me.bVermassungUmr)
            Utility.Deserialize(stream, Me.iMassHilfspunkt)
            Utility.Deserialize(stream, Me.iWinkelBezug)
            Utility.Deserialize(stream, Me.iVarianteF1Handelstyp)
            Utility.Deserialize(stream, Me.bSprosseCmdGrafisch)
            Utility.Deserialize(stream, Me.bSprosseF1KombiEin)
            Utility.Deserialize(stream, Me.iSprBemBezug)
            Utility.Deserialize(stream, Me.iSprBemRichtung)
            Utility.Deserialize(stream, Me.iAnzNachkomma)
            Utility.Deserialize(stream, Me.iAnzeigeStatus)
            Utility.Deserialize(stream, Me.iF1AnzeigePanzerBed)
            Utility.Deserialize(stream, Me.bKeineFeldNr600)
            Utility.Deserialize(stream, Me.bKeineAutomatikEinzel)
            Utility.Deserialize(stream, Me.iAnzeigeSprGlas)
            Utility.Deserialize(stream, Me.bSetzeEinzelSprMitOk)
            ' Single members, read between the Short block and iLetzeFarbe.
            Utility.Deserialize(stream, Me.eFormWidth)
            Utility.Deserialize(stream, Me.eFormHeight)
            Utility.Deserialize(stream, Me.iLetzeFarbe)
            Utility.Deserialize(stream, Me.iKlickAbstand)
            Utility.Deserialize(stream, Me.iAnzeigeKanteRahmen)
            Utility.Deserialize(stream, Me.iUmrissStart)
            Utility.Deserialize(stream, Me.iFarbeSandwich)
            ' The Byte32 key, the filler byte, then font size and bold flag, in that order.
            Utility.Deserialize(stream, Me.sPicMassFont)
            Utility.Deserialize(stream, Me.yFiller)
            Utility.Deserialize(stream, Me.iPicMassFontSize)
            Utility.Deserialize(stream, Me.bPicMassFontBold)
            Utility.Deserialize(stream, Me.bFormMaximized)
            Utility.Deserialize(stream, Me.bF1GlasSortiert)
            Utility.Deserialize(stream, Me.iUebDetailAnzeige)
            Utility.Deserialize(stream, Me.iUebDetailKantenLg)
            Utility.Deserialize(stream, Me.iAnzahlHilfeZeilen)
            Utility.Deserialize(stream, Me.iOptGlasVermZoomFeld)
            Utility.Deserialize(stream, Me.bKeyNumerisch)
            Utility.Deserialize(stream, Me.bUebLayerAusblenden)
            Utility.Deserialize(stream, Me.iUebChkLayer)
            Utility.Deserialize(stream, Me.bOhneZugabe)
            Utility.Deserialize(stream, Me.bFuellungAusStammdaten)
            Utility.Deserialize(stream, Me.bStatusBeschlagBeiEnde)
            Utility.Deserialize(stream, Me.bStatusFalzwechsel)
            Utility.Deserialize(stream, Me.bStulpEinzelMarkieren)
            Utility.Deserialize(stream, Me.bAnsichtAussen)
            Utility.Deserialize(stream, Me.bAnsichtAlsVonAussenErfasst)
            ' The Byte32S key follows the bAnsichtAussen block and bAnsichtAlsVonAussenErfasst.
            Utility.Deserialize(stream, Me.sPicMassFont32)
            Utility.Deserialize(stream, Me.bDrucktexteF1)
            ' The inch flag is decoded by hand. A first byte of 0 or 32 gives False and anything
            ' else gives True. So a stored 32 here always clears inch display, with no fallback to
            ' a default.
            Dim bValue As Byte = 0
            Utility.Deserialize(stream, bValue)
            If bValue = 0 Or bValue = 32 Then
                Me.bMassAnzeigeInInch = False
            Else
                Me.bMassAnzeigeInInch = True
            End If
            ' Second byte of the flag, read only to move the position on; its value is not used
            ' afterwards.
            Utility.Deserialize(stream, bValue)
            Utility.Deserialize(stream, Me.iVarianteF1FormenGebilde)
            ' Bis hier ist die Struktur nach Windows kompatibel (s. Version 15.1)
            ' ab hier  mit Kennzeichnung 0=false 1=true 32=default   (s.DeserializeBoolWithDefault )
            Me.bRibbonNurEnabledCommandsSichtbar = DeserializeBoolWithDefault(stream, True)
            ' Each flag below gets its default from the second argument, not from its initializer.
            Me.bEntwurfListe = DeserializeBoolWithDefault(stream, True)
            Me.bCADToolbarSichtbarOben = DeserializeBoolWithDefault(stream, True)
            ' False defaults for the left and bottom toolbars, the integrated evaluation and the
            ' scrollbars.
            Me.bCADToolbarSichtbarLinks = DeserializeBoolWithDefault(stream, False)
            Me.bCADToolbarSichtbarUnten = DeserializeBoolWithDefault(stream, False)
            Me.bCADAuswertungIntegriert = DeserializeBoolWithDefault(stream, False)
            Me.bCADScrollbars = DeserializeBoolWithDefault(stream, False)
            ' Default False, so a record carrying 32 here shows plain inch instead of the foot
            ' format.
            Me.bInchWithFoot = DeserializeBoolWithDefault(stream, False)
            Me.bCADClickFocusInsEingabefeld = DeserializeBoolWithDefault(stream, True)

            ' Plain read without the 32 handling of DeserializeBoolWithDefault.
            Utility.Deserialize(stream, Me.bAnsichtAussenAluPlus)

            ' The 125-wide reserved block is the last thing read; nothing in the input after it is
            ' consumed.
            Utility.Deserialize(stream, Me.sFrei)

        Finally
            ' Flush and Close run on both success and failure.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

#End Region

#Region "ISimpleCloneable(Of BenutzerDaten)"

    ''' <summary>
    ''' Copies every member into a new instance; the number and order of members match Serialize.
    ''' </summary>
    Public Function Clone() As BenutzerDaten Implements ISimpleCloneable(Of BenutzerDaten).Clone
        ' The default constructor runs first, so result already owns arrays of the right sizes
        ' before anything is copied into them.
        Dim result As New BenutzerDaten()

        result.bKurzHilfe = Me.bKurzHilfe
        result.bKurzText = Me.bKurzText
        result.bBemFontSmall = Me.bBemFontSmall
        result.bGefuellteProfile = Me.bGefuellteProfile
        result.bTitelFarbe = Me.bTitelFarbe
        ' Copies into result's own six-element array. The length comes from the source, which
        ' matches because both arrays come from the same initializer.
        Array.Copy(Me.bShowBem, result.bShowBem, Me.bShowBem.Length)
        ' Colour entries are handed to Utility.Clone, with result's existing thirty-element array
        ' as the target.
        Utility.Clone(Me.tFarbe, result.tFarbe)
        result.iOptionenFeld = Me.iOptionenFeld
        result.iOptionenFibFeld = Me.iOptionenFibFeld
        result.iOptionenSeite = Me.iOptionenSeite
        ' FixedString.Clone gives result its own object, and the setter then checks its length
        ' against result's field.
        result.sKunstEinlAnschluss = Me.sKunstEinlAnschluss.Clone()
        result.sKunstAufdAnschluss = Me.sKunstAufdAnschluss.Clone()
        result.iVarianteF1Koppeln = Me.iVarianteF1Koppeln
        result.iVarianteF1Formen = Me.iVarianteF1Formen
        result.iVarianteF1Beschlag = Me.iVarianteF1Beschlag
        result.iVarianteF1Laengsprofil = Me.iVarianteF1Laengsprofil
        result.iVarianteF1Fuellung = Me.iVarianteF1Fuellung
        result.sEinlegerfolgeRechteck = Me.sEinlegerfolgeRechteck.Clone()
        result.sAufdopplungfolgeRechteck = Me.sAufdopplungfolgeRechteck.Clone()
        result.iEinlegerAufbau = Me.iEinlegerAufbau
        result.iAufdopplungAufbau = Me.iAufdopplungAufbau
        result.bBemassungMitOk = Me.bBemassungMitOk
        result.iFormTop = Me.iFormTop
        result.iFormLeft = Me.iFormLeft
        result.lBildpixelX = Me.lBildpixelX
        result.lBildpixelY = Me.lBildpixelY
        result.iOptGlasStandard = Me.iOptGlasStandard
        result.iOptGlasSandwich = Me.iOptGlasSandwich
        result.iOptGlasPaket = Me.iOptGlasPaket
        result.iVarianteF1Sprossen = Me.iVarianteF1Sprossen
        result.sBldProfArtH = Me.sBldProfArtH.Clone()
        result.sBldProfArtK = Me.sBldProfArtK.Clone()
        result.sFlgProfArtH = Me.sFlgProfArtH.Clone()
        result.sFlgProfArtK = Me.sFlgProfArtK.Clone()
        result.bVermassungUmr = Me.bVermassungUmr
        result.iMassHilfspunkt = Me.iMassHilfspunkt
        result.iWinkelBezug = Me.iWinkelBezug
        result.iVarianteF1Handelstyp = Me.iVarianteF1Handelstyp
        result.bSprosseCmdGrafisch = Me.bSprosseCmdGrafisch
        result.bSprosseF1KombiEin = Me.bSprosseF1KombiEin
        result.iSprBemBezug = Me.iSprBemBezug
        result.iSprBemRichtung = Me.iSprBemRichtung
        result.iAnzNachkomma = Me.iAnzNachkomma
        result.iAnzeigeStatus = Me.iAnzeigeStatus
        result.iF1AnzeigePanzerBed = Me.iF1AnzeigePanzerBed
        result.bKeineFeldNr600 = Me.bKeineFeldNr600
        result.bKeineAutomatikEinzel = Me.bKeineAutomatikEinzel
        result.iAnzeigeSprGlas = Me.iAnzeigeSprGlas
        result.bSetzeEinzelSprMitOk = Me.bSetzeEinzelSprMitOk
        result.eFormWidth = Me.eFormWidth
        result.eFormHeight = Me.eFormHeight
        result.iLetzeFarbe = Me.iLetzeFarbe
        result.iKlickAbstand = Me.iKlickAbstand
        result.iAnzeigeKanteRahmen = Me.iAnzeigeKanteRahmen
        result.iUmrissStart = Me.iUmrissStart
        result.iFarbeSandwich = Me.iFarbeSandwich
        ' Both Byte32 keys are cloned, so the copy does not share them with this instance.
        result.sPicMassFont = Me.sPicMassFont.Clone()
        result.yFiller = Me.yFiller
        result.iPicMassFontSize = Me.iPicMassFontSize
        result.bPicMassFontBold = Me.bPicMassFontBold
        result.bFormMaximized = Me.bFormMaximized
        result.bF1GlasSortiert = Me.bF1GlasSortiert
        result.iUebDetailAnzeige = Me.iUebDetailAnzeige
        result.iUebDetailKantenLg = Me.iUebDetailKantenLg
        result.iAnzahlHilfeZeilen = Me.iAnzahlHilfeZeilen
        result.iOptGlasVermZoomFeld = Me.iOptGlasVermZoomFeld
        result.bKeyNumerisch = Me.bKeyNumerisch
        result.bUebLayerAusblenden = Me.bUebLayerAusblenden
        result.iUebChkLayer = Me.iUebChkLayer
        result.bOhneZugabe = Me.bOhneZugabe
        result.bFuellungAusStammdaten = Me.bFuellungAusStammdaten
        result.bStatusBeschlagBeiEnde = Me.bStatusBeschlagBeiEnde
        result.bStatusFalzwechsel = Me.bStatusFalzwechsel
        result.bStulpEinzelMarkieren = Me.bStulpEinzelMarkieren
        ' Same direct element copy as for bShowBem, here for the four-element array.
        Array.Copy(Me.bAnsichtAussen, result.bAnsichtAussen, Me.bAnsichtAussen.Length)
        result.bAnsichtAlsVonAussenErfasst = Me.bAnsichtAlsVonAussenErfasst
        result.sPicMassFont32 = Me.sPicMassFont32.Clone()
        result.bDrucktexteF1 = Me.bDrucktexteF1
        ' Copied through the property, which only stores the value into the backing field.
        result.bMassAnzeigeInInch = Me.bMassAnzeigeInInch
        result.iVarianteF1FormenGebilde = Me.iVarianteF1FormenGebilde
        result.bRibbonNurEnabledCommandsSichtbar = Me.bRibbonNurEnabledCommandsSichtbar
        result.bEntwurfListe = Me.bEntwurfListe
        result.bCADToolbarSichtbarOben = Me.bCADToolbarSichtbarOben
        result.bCADToolbarSichtbarLinks = Me.bCADToolbarSichtbarLinks
        result.bCADToolbarSichtbarUnten = Me.bCADToolbarSichtbarUnten
        result.bCADAuswertungIntegriert = Me.bCADAuswertungIntegriert
        result.bCADScrollbars = Me.bCADScrollbars
        result.bInchWithFoot = Me.bInchWithFoot
        result.bCADClickFocusInsEingabefeld = Me.bCADClickFocusInsEingabefeld
        result.bAnsichtAussenAluPlus = Me.bAnsichtAussenAluPlus
        ' The reserved block is cloned as well, so writing into the copy's sFrei leaves this
        ' instance unchanged.
        result.sFrei = Me.sFrei.Clone()

        Return result
    End Function
#End Region

    ''' <summary>
    ''' Adds up the stored size of every member in the same order as Serialize. Serialize passes the
    ''' total to ArchiveStream, so each member written there needs a matching line here.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSize As Integer = 0
        iSize += Utility.SizeOf(Me.bKurzHilfe)
        iSize += Utility.SizeOf(Me.bKurzText)
        iSize += Utility.SizeOf(Me.bBemFontSmall)
        iSize += Utility.SizeOf(Me.bGefuellteProfile)
        iSize += Utility.SizeOf(Me.bTitelFarbe)
        ' Array members count as whole blocks, as reported by Utility.SizeOf for the array passed
        ' in.
        iSize += Utility.SizeOf(Me.bShowBem)
        iSize += Utility.SizeOf(Me.tFarbe)
        iSize += Utility.SizeOf(Me.iOptionenFeld)
        iSize += Utility.SizeOf(Me.iOptionenFibFeld)
        iSize += Utility.SizeOf(Me.iOptionenSeite)
        iSize += Utility.SizeOf(Me.sKunstEinlAnschluss)
        iSize += Utility.SizeOf(Me.sKunstAufdAnschluss)
        iSize += Utility.SizeOf(Me.iVarianteF1Koppeln)
        iSize += Utility.SizeOf(Me.iVarianteF1Formen)
        iSize += Utility.SizeOf(Me.iVarianteF1Beschlag)
        iSize += Utility.SizeOf(Me.iVarianteF1Laengsprofil)
        iSize += Utility.SizeOf(Me.iVarianteF1Fuellung)
        iSize += Utility.SizeOf(Me.sEinlegerfolgeRechteck)
        iSize += Utility.SizeOf(Me.sAufdopplungfolgeRechteck)
        iSize += Utility.SizeOf(Me.iEinlegerAufbau)
        iSize += Utility.SizeOf(Me.iAufdopplungAufbau)
        iSize += Utility.SizeOf(Me.bBemassungMitOk)
        iSize += Utility.SizeOf(Me.iFormTop)
        iSize += Utility.SizeOf(Me.iFormLeft)
        iSize += Utility.SizeOf(Me.lBildpixelX)
        iSize += Utility.SizeOf(Me.lBildpixelY)
        iSize += Utility.SizeOf(Me.iOptGlasStandard)
        iSize += Utility.SizeOf(Me.iOptGlasSandwich)
        iSize += Utility.SizeOf(Me.iOptGlasPaket)
        iSize += Utility.SizeOf(Me.iVarianteF1Sprossen)
        iSize += Utility.SizeOf(Me.sBldProfArtH)
        iSize += Utility.SizeOf(Me.sBldProfArtK)
        iSize += Utility.SizeOf(Me.sFlgProfArtH)
        iSize += Utility.SizeOf(Me.sFlgProfArtK)
        iSize += Utility.SizeOf(Me.bVermassungUmr)
        iSize += Utility.SizeOf(Me.iMassHilfspunkt)
        iSize += Utility.SizeOf(Me.iWinkelBezug)
        iSize += Utility.SizeOf(Me.iVarianteF1Handelstyp)
        iSize += Utility.SizeOf(Me.bSprosseCmdGrafisch)
        iSize += Utility.SizeOf(Me.bSprosseF1KombiEin)
        iSize += Utility.SizeOf(Me.iSprBemBezug)
        iSize += Utility.SizeOf(Me.iSprBemRichtung)
        iSize += Utility.SizeOf(Me.iAnzNachkomma)
        iSize += Utility.SizeOf(Me.iAnzeigeStatus)
        iSize += Utility.SizeOf(Me.iF1AnzeigePanzerBed)
        iSize += Utility.SizeOf(Me.bKeineFeldNr600)
        iSize += Utility.SizeOf(Me.bKeineAutomatikEinzel)
        iSize += Utility.SizeOf(Me.iAnzeigeSprGlas)
        iSize += Utility.SizeOf(Me.bSetzeEinzelSprMitOk)
        iSize += Utility.SizeOf(Me.eFormWidth)
        iSize += Utility.SizeOf(Me.eFormHeight)
        iSize += Utility.SizeOf(Me.iLetzeFarbe)
        iSize += Utility.SizeOf(Me.iKlickAbstand)
        iSize += Utility.SizeOf(Me.iAnzeigeKanteRahmen)
        iSize += Utility.SizeOf(Me.iUmrissStart)
        iSize += Utility.SizeOf(Me.iFarbeSandwich)
        iSize += Utility.SizeOf(Me.sPicMassFont)
        iSize += Utility.SizeOf(Me.yFiller)
        iSize += Utility.SizeOf(Me.iPicMassFontSize)
        iSize += Utility.SizeOf(Me.bPicMassFontBold)
        iSize += Utility.SizeOf(Me.bFormMaximized)
        iSize += Utility.SizeOf(Me.bF1GlasSortiert)
        iSize += Utility.SizeOf(Me.iUebDetailAnzeige)
        iSize += Utility.SizeOf(Me.iUebDetailKantenLg)
        iSize += Utility.SizeOf(Me.iAnzahlHilfeZeilen)
        iSize += Utility.SizeOf(Me.iOptGlasVermZoomFeld)
        iSize += Utility.SizeOf(Me.bKeyNumerisch)
        iSize += Utility.SizeOf(Me.bUebLayerAusblenden)
        iSize += Utility.SizeOf(Me.iUebChkLayer)
        iSize += Utility.SizeOf(Me.bOhneZugabe)
        iSize += Utility.SizeOf(Me.bFuellungAusStammdaten)
        iSize += Utility.SizeOf(Me.bStatusBeschlagBeiEnde)
        iSize += Utility.SizeOf(Me.bStatusFalzwechsel)
        iSize += Utility.SizeOf(Me.bStulpEinzelMarkieren)
        iSize += Utility.SizeOf(Me.bAnsichtAussen)
        iSize += Utility.SizeOf(Me.bAnsichtAlsVonAussenErfasst)
        iSize += Utility.SizeOf(Me.sPicMassFont32)
        iSize += Utility.SizeOf(Me.bDrucktexteF1)
        ' Counted with Utility.SizeOf for a Boolean, like the other flags.
        iSize += Utility.SizeOf(Me.bMassAnzeigeInInch)
        iSize += Utility.SizeOf(Me.iVarianteF1FormenGebilde)
        ' Die folgenden Parameter dürfen wegen der Kompatibilität nie gelöscht werden.
        iSize += Utility.SizeOf(Me.bRibbonNurEnabledCommandsSichtbar)
        ' The CAD flags each add what Utility.SizeOf reports for a Boolean.
        iSize += Utility.SizeOf(Me.bEntwurfListe)
        iSize += Utility.SizeOf(Me.bCADToolbarSichtbarOben)
        iSize += Utility.SizeOf(Me.bCADToolbarSichtbarLinks)
        iSize += Utility.SizeOf(Me.bCADToolbarSichtbarUnten)
        iSize += Utility.SizeOf(Me.bCADAuswertungIntegriert)
        iSize += Utility.SizeOf(Me.bCADScrollbars)
        iSize += Utility.SizeOf(Me.bInchWithFoot)
        iSize += Utility.SizeOf(Me.bCADClickFocusInsEingabefeld)
        ' This flag and the reserved block close the size, matching the last two writes in
        ' Serialize.
        iSize += Utility.SizeOf(Me.bAnsichtAussenAluPlus)

        ' The reserved block is included, so the total covers the 125-wide tail.
        iSize += Utility.SizeOf(Me.sFrei)
        Return iSize
    End Function


    ''' <summary>
    ''' Serializes the object to byte array.
    ''' </summary>
    ''' <see cref="ITransformable.Serialize"></see>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created with the total from SizeOf before any write.
        Dim stream As New ArchiveStream(Me.SizeOf())
        ' Stays Nothing unless every write and the ini update succeed; an exception leaves the
        ' method without returning anything.
        Dim data As Byte() = Nothing
        Try
            ' The write order here is the read order in Deserialize.
            stream.WriteBytes(Utility.Serialize(Me.bKurzHilfe))
            stream.WriteBytes(Utility.Serialize(Me.bKurzText))
            stream.WriteBytes(Utility.Serialize(Me.bBemFontSmall))
            stream.WriteBytes(Utility.Serialize(Me.bGefuellteProfile))
            stream.WriteBytes(Utility.Serialize(Me.bTitelFarbe))
            stream.WriteBytes(Utility.Serialize(Me.bShowBem))
            stream.WriteBytes(Utility.Serialize(Me.tFarbe))
            stream.WriteBytes(Utility.Serialize(Me.iOptionenFeld))
            stream.WriteBytes(Utility.Serialize(Me.iOptionenFibFeld))
            stream.WriteBytes(Utility.Serialize(Me.iOptionenSeite))
            stream.WriteBytes(Utility.Serialize(Me.sKunstEinlAnschluss))
            stream.WriteBytes(Utility.Serialize(Me.sKunstAufdAnschluss))
            stream.WriteBytes(Utility.Serialize(Me.iVarianteF1Koppeln))
            stream.WriteBytes(Utility.Serialize(Me.iVarianteF1Formen))
            stream.WriteBytes(Utility.Serialize(Me.iVarianteF1Beschlag))
            stream.WriteBytes(Utility.Serialize(Me.iVarianteF1Laengsprofil))
            stream.WriteBytes(Utility.Serialize(Me.iVarianteF1Fuellung))
            stream.WriteBytes(Utility.Serialize(Me.sEinlegerfolgeRechteck))
            stream.WriteBytes(Utility.Serialize(Me.sAufdopplungfolgeRechteck))
            stream.WriteBytes(Utility.Serialize(Me.iEinlegerAufbau))
            stream.WriteBytes(Utility.Serialize(Me.iAufdopplungAufbau))
            stream.WriteBytes(Utility.Serialize(Me.bBemassungMitOk))
            stream.WriteBytes(Utility.Serialize(Me.iFormTop))
            stream.WriteBytes(Utility.Serialize(Me.iFormLeft))
            stream.WriteBytes(Utility.Serialize(Me.lBildpixelX))
            stream.WriteBytes(Utility.Serialize(Me.lBildpixelY))
            stream.WriteBytes(Utility.Serialize(Me.iOptGlasStandard))
            stream.WriteBytes(Utility.Serialize(Me.iOptGlasSandwich))
            stream.WriteBytes(Utility.Serialize(Me.iOptGlasPaket))
            stream.WriteBytes(Utility.Serialize(Me.iVarianteF1Sprossen))
            stream.WriteBytes(Utility.Serialize(Me.sBldProfArtH))
            stream.WriteBytes(Utility.Serialize(Me.sBldProfArtK))
            stream.WriteBytes(Utility.Serialize(Me.sFlgProfArtH))
            stream.WriteBytes(Utility.Serialize(Me.sFlgProfArtK))
            stream.WriteBytes(Utility.Serialize(Me.bVermassungUmr))
            stream.WriteBytes(Utility.Serialize(Me.iMassHilfspunkt))
            stream.WriteBytes(Utility.Serialize(Me.iWinkelBezug))
            stream.WriteBytes(Utility.Serialize(Me.iVarianteF1Handelstyp))
            stream.WriteBytes(Utility.Serialize(Me.bSprosseCmdGrafisch))
            stream.WriteBytes(Utility.Serialize(Me.bSprosseF1KombiEin))
            stream.WriteBytes(Utility.Serialize(Me.iSprBemBezug))
            stream.WriteBytes(Utility.Serialize(Me.iSprBemRichtung))
            stream.WriteBytes(Utility.Serialize(Me.iAnzNachkomma))
            stream.WriteBytes(Utility.Serialize(Me.iAnzeigeStatus))
            stream.WriteBytes(Utility.Serialize(Me.iF1AnzeigePanzerBed))
            stream.WriteBytes(Utility.Serialize(Me.bKeineFeldNr600))
            stream.WriteBytes(Utility.Serialize(Me.bKeineAutomatikEinzel))
            stream.WriteBytes(Utility.Serialize(Me.iAnzeigeSprGlas))
            stream.WriteBytes(Utility.Serialize(Me.bSetzeEinzelSprMitOk))
            stream.WriteBytes(Utility.Serialize(Me.eFormWidth))
            stream.WriteBytes(Utility.Serialize(Me.eFormHeight))
            stream.WriteBytes(Utility.Serialize(Me.iLetzeFarbe))
            stream.WriteBytes(Utility.Serialize(Me.iKlickAbstand))
            stream.WriteBytes(Utility.Serialize(Me.iAnzeigeKanteRahmen))
            stream.WriteBytes(Utility.Serialize(Me.iUmrissStart))
            stream.WriteBytes(Utility.Serialize(Me.iFarbeSandwich))
            stream.WriteBytes(Utility.Serialize(Me.sPicMassFont))
            stream.WriteBytes(Utility.Serialize(Me.yFiller))
            stream.WriteBytes(Utility.Serialize(Me.iPicMassFontSize))
            stream.WriteBytes(Utility.Serialize(Me.bPicMassFontBold))
            stream.WriteBytes(Utility.Serialize(Me.bFormMaximized))
            stream.WriteBytes(Utility.Serialize(Me.bF1GlasSortiert))
            stream.WriteBytes(Utility.Serialize(Me.iUebDetailAnzeige))
            stream.WriteBytes(Utility.Serialize(Me.iUebDetailKantenLg))
            stream.WriteBytes(Utility.Serialize(Me.iAnzahlHilfeZeilen))
            stream.WriteBytes(Utility.Serialize(Me.iOptGlasVermZoomFeld))
            stream.WriteBytes(Utility.Serialize(Me.bKeyNumerisch))
            stream.WriteBytes(Utility.Serialize(Me.bUebLayerAusblenden))
            stream.WriteBytes(Utility.Serialize(Me.iUebChkLayer))
            stream.WriteBytes(Utility.Serialize(Me.bOhneZugabe))
            stream.WriteBytes(Utility.Serialize(Me.bFuellungAusStammdaten))
            stream.WriteBytes(Utility.Serialize(Me.bStatusBeschlagBeiEnde))
            stream.WriteBytes(Utility.Serialize(Me.bStatusFalzwechsel))
            stream.WriteBytes(Utility.Serialize(Me.bStulpEinzelMarkieren))
            stream.WriteBytes(Utility.Serialize(Me.bAnsichtAussen))
            stream.WriteBytes(Utility.Serialize(Me.bAnsichtAlsVonAussenErfasst))
            stream.WriteBytes(Utility.Serialize(Me.sPicMassFont32))
            stream.WriteBytes(Utility.Serialize(Me.bDrucktexteF1))
            ' Written like any other flag; Deserialize decodes these bytes by hand, treating 0 or
            ' 32 as False.
            stream.WriteBytes(Utility.Serialize(Me.bMassAnzeigeInInch))
            stream.WriteBytes(Utility.Serialize(Me.iVarianteF1FormenGebilde))
            ' Serialize writes no explicit default marker; the 32 case is handled only when
            ' reading.
            stream.WriteBytes(Utility.Serialize(Me.bRibbonNurEnabledCommandsSichtbar))
            stream.WriteBytes(Utility.Serialize(Me.bEntwurfListe))
            stream.WriteBytes(Utility.Serialize(Me.bCADToolbarSichtbarOben))
            stream.WriteBytes(Utility.Serialize(Me.bCADToolbarSichtbarLinks))
            stream.WriteBytes(Utility.Serialize(Me.bCADToolbarSichtbarUnten))
            stream.WriteBytes(Utility.Serialize(Me.bCADAuswertungIntegriert))
            stream.WriteBytes(Utility.Serialize(Me.bCADScrollbars))
            stream.WriteBytes(Utility.Serialize(Me.bInchWithFoot))
            stream.WriteBytes(Utility.Serialize(Me.bCADClickFocusInsEingabefeld))
            stream.WriteBytes(Utility.Serialize(Me.bAnsichtAussenAluPlus))
            ' The reserved block is written last, matching the final read in Deserialize.
            stream.WriteBytes(Utility.Serialize(Me.sFrei))

            ' Taken after all writes and before the ini update, so the returned bytes do not
            ' depend on the ini step.
            data = stream.ToArray()
            ' Every serialization also rewrites the two inch settings in the per-user ini file.
            ' The call runs inside Try, so an exception there propagates and no data is returned.
            WriteReadableIni()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return data
    End Function

    ''' <summary>
    ''' Turns a flag into the ini text: True becomes "1", False becomes "0". The function name is
    ''' assigned first and that same value is then returned.
    ''' </summary>
    Public Function BoolForIni(pbBool As Boolean) As String
        If pbBool Then
            BoolForIni = "1"
        Else
            BoolForIni = "0"
        End If
        Return BoolForIni
    End Function
    ''' <summary>
    '''  Parameter in eine ini-Datei schreiben
    ''' </summary>
    Public Sub WriteReadableIni()
        ' The file sits in the configured data path and is named after the trimmed editor value;
        ' for example, a value of " ABC " gives user_Erf_ABC.ini.
        Dim pcFilen As String = Path.Combine(SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.DataPath, "user_Erf_" + Public50.CSaftmerk.bearbeiter.ToString.Trim + ".ini")
        ' Writes key MassAnzeigeInInch in section Construction from the backing field, so the ini
        ' shows the value at serialization time; for example, inch display on writes "1".
        Interop.Win32.Kernel32.WritePrivateProfileString("Construction", "MassAnzeigeInInch", BoolForIni(Me.m_bMassAnzeigeInInch), pcFilen)
        ' Writes InchWithFoot in the same section and file, again from the backing field.
        Interop.Win32.Kernel32.WritePrivateProfileString("Construction", "InchWithFoot", BoolForIni(Me.m_bInchWithFoot), pcFilen)
    End Sub

End Class
End Namespace
