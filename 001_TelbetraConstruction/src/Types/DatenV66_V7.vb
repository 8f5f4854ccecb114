' Holds one large mutable block of processing state: Short and Integer counters, many independent
' Boolean flags, fixed-size Single, Short and Boolean tables, a two-dimensional
' AnstrichKalkulation table, a Char and a set of strings. Scalar setters store whatever they
' receive. String setters refuse Nothing. Array setters check the total element count and then
' copy into the existing backing array, so each table keeps the size from its field declaration
' for the whole life of the object. Array getters return the backing array itself, so a caller
' that writes an element changes this object directly. Clone creates a fresh instance through the
' constructor and then copies every field across.
Namespace Types
''' <summary>
''' The class is NotInheritable, so Clone's field-by-field copy covers every field the type can
''' have. Any field added later needs its own line in Clone, or the copy keeps whatever the
''' constructor gave it.
''' </summary>
Public NotInheritable Class DatenV66_V7
    Implements ISimpleCloneable(Of DatenV66_V7)

    ''' <summary>
    ''' Upper bounds 5, 4 and 6 give dimensions of 6 by 5 by 7, so Length is 210. The setter and
    ''' Clone check and copy by that total.
    ''' </summary>
    Private m_eMatPrSpr(5, 4, 6) As Single
    ''' <summary>
    ''' Upper bound 7 gives eight elements, indices 0 to 7.
    ''' </summary>
    Private m_eMatPrGrdMat(7) As Single
    ''' <summary>
    ''' The Short and Integer fields start at zero. Their setters store any value without a range
    ''' check, so anything from -32768 to 32767 is kept for a Short.
    ''' </summary>
    Private m_iPrfAendGrd As Short
    Private m_iPrfAendToDo As Short
    Private m_iOnlineNr As Short
    Private m_iAnzPos As Short
    Private m_iAktPos As Short
    Private m_iFensterForm As Short
    Private m_iJobHandle As Integer
    Private m_iVorhAnbaute As Short
    ''' <summary>
    ''' Three elements, indices 0 to 2.
    ''' </summary>
    Private m_iUmsComAnbaute(2) As Short
    ''' <summary>
    ''' Starts at the default value of UserGroup. Clone copies it across by plain assignment.
    ''' </summary>
    Private m_iBerechGrp As Telbetra.Construction.Services.UserGroup
    ''' <summary>
    ''' The Boolean flags from here on start False. No setter checks them or couples one flag to
    ''' another.
    ''' </summary>
    Private m_bOnlineTest As Boolean
    Private m_bUnicodeBeleg As Boolean
    Private m_bAlternativAuswerten As Boolean
    Private m_bAlternativPosition As Boolean
    Private m_bSingleGriffsitz As Boolean
    Private m_bBedienSeiteNachWahl As Boolean
    Private m_bAufdAusStdNachReihenfolge As Boolean
    Private m_bNeuePosition As Boolean
    Private m_bNeueTypPosition As Boolean
    Private m_bQusAuftragskopfAusgeben As Boolean
    Private m_bKeinPCopy As Boolean
    Private m_bGrafikGitterZeichnen As Boolean
    Private m_bFremdF1 As Boolean
    Private m_bVersion7 As Boolean
    Private m_b3StandardGlasarten As Boolean
    Private m_bLeseStandard As Boolean
    Private m_bWechselGlasFlgFib As Boolean
    Private m_bFehlerInDatei As Boolean
    Private m_bWarnungenInDatei As Boolean
    Private m_bHinweiseInDatei As Boolean
    Private m_bGrunddatenChange As Boolean
    Private m_bPreisfindung As Boolean
    Private m_bKalkulationsFlagpruefen As Boolean
    Private m_bAufdChangeH As Boolean
    Private m_bAufdChangeK As Boolean
    Private m_bFensterPreisNeu As Boolean
    Private m_bFensterTextNeu As Boolean
    Private m_bRolladenPreisNeu As Boolean
    Private m_bRolladenTextNeu As Boolean
    ''' <summary>
    ''' Five elements, indices 0 to 4.
    ''' </summary>
    Private m_bErsetzeLuft(4) As Boolean
    ''' <summary>
    ''' Eighteen elements, indices 0 to 17.
    ''' </summary>
    Private m_bErsetzeLieferArt(17) As Boolean
    Private m_iRolladenauswertung As Short
    Private m_iJalousieauswertung As Short
    Private m_iFliegengitterauswertung As Short
    Private m_iAnzVorSys As Short
    Private m_iKantBezLg As Short
    Private m_iKantBezBrDi As Short
    Private m_bKantelKalkulation As Boolean
    Private m_bEigenschaftenChange As Boolean
    Private m_iBelegLaufNr As Short
    Private m_iIdxStd As Short
    Private m_iAuswStatus As Short
    ''' <summary>
    ''' Each of these three tables has three elements, indices 0 to 2, and their setters accept only
    ''' a three-element array.
    ''' </summary>
    Private m_iStdFlgSysH(2) As Short
    Private m_iStdFlgSysK(2) As Short
    Private m_iSprVar(2) As Short
    ''' <summary>
    ''' Upper bounds 3 and 8 give a 4 by 9 table of 36 elements. The constructor prepares it with
    ''' Utility.Initialize, and Clone copies it with Utility.Clone instead of Array.Copy.
    ''' </summary>
    Private m_tAnstrKalk(3, 8) As AnstrichKalkulation
    ''' <summary>
    ''' This field has no initializer, so it starts as the Char with value 0.
    ''' </summary>
    Private m_sHolzCbmBezug As Char
    ''' <summary>
    ''' The string fields start empty rather than Nothing. Together with the null checks in their
    ''' setters, this keeps every string getter in the shown code from returning Nothing.
    ''' </summary>
    Private m_sSprache2 As String = String.Empty
    Private m_sBelegNr As String = String.Empty
    Private m_sVorgangNr As String = String.Empty
    Private m_sLosBelegNr As String = String.Empty
    Private m_sFertAuftNr As String = String.Empty
    Private m_sBelegEndung As String = String.Empty
    Private m_sBelegPfad As String = String.Empty
    Private m_sBelegArtKennung As String = String.Empty
    Private m_sBelegArt As String = String.Empty
    Private m_sBelegArtKey As String = String.Empty
    Private m_sBereichAft As String = String.Empty
    Private m_sElementKennung As String = String.Empty
    Private m_sAuswertBasis As String = String.Empty
    Private m_sAnbauAuswertBasis As String = String.Empty
    Private m_sAnbauPreisTab As String = String.Empty
    Private m_sRolladenAuswertBasis As String = String.Empty
    Private m_sRolladenPreisTab As String = String.Empty
    Private m_sRolladenVorlage As String = String.Empty
    Private m_sJalousieAuswertBasis As String = String.Empty
    Private m_sJalousiePreisTab As String = String.Empty
    Private m_sJalousieVorlage As String = String.Empty
    Private m_sFliegengitterAuswertBasis As String = String.Empty
    Private m_sFliegengitterPreisTab As String = String.Empty
    Private m_sFliegengitterVorlage As String = String.Empty
    Private m_sPfadTempVergleich As String = String.Empty
    Private m_sPfadTempAktuell As String = String.Empty

    ''' <summary>
    ''' Clone also relies on this constructor to give the copy arrays of its own. Each array is
    ''' passed in through its property getter, which returns the backing field, so
    ''' Utility.Initialize works on the field itself. The Single, Short and Boolean tables get fill
    ''' values equal to their type defaults. The AnstrichKalkulation table gets no fill value.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(Of Single)(eMatPrSpr, 0.0F)
        Utility.Initialize(Of Single)(eMatPrGrdMat, 0.0F)
        Utility.Initialize(Of Short)(iUmsComAnbaute, 0S)
        Utility.Initialize(Of Boolean)(bErsetzeLuft, False)
        Utility.Initialize(Of Boolean)(bErsetzeLieferArt, False)
        Utility.Initialize(Of Short)(iStdFlgSysH, 0S)
        Utility.Initialize(Of Short)(iStdFlgSysK, 0S)
        Utility.Initialize(Of Short)(iSprVar, 0S)
        Utility.Initialize(Of AnstrichKalkulation)(tAnstrKalk)
        ' Unlike the other strings, this one starts as a one-character string holding the null
        ' character. Its Length is 1, so it does not compare equal to String.Empty until a caller
        ' sets it.
        sBelegArtKennung = New String(ControlChars.NullChar, 1)
    End Sub

    ''' <summary>
    ''' The getter returns the live 6 by 5 by 7 array. The setter checks only the total Length of
    ''' 210, not the shape. A 7 by 5 by 6 argument also has 210 elements and passes. Array.Copy then
    ''' copies in row-major order, so its elements land at different index triples.
    ''' </summary>
    Public Property eMatPrSpr As Single(,,)
        Get
            Return m_eMatPrSpr
        End Get
        Set(value As Single(,,))
            ' Nothing is refused before Length is read. Reading Length on Nothing would otherwise
            ' fail with a NullReferenceException.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eMatPrSpr.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' The values are copied into the existing array rather than the reference being
            ' stored. Later changes to the caller's argument therefore do not show up here.
            Array.Copy(value, m_eMatPrSpr, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Only an eight-element Single array passes. A shorter or longer one raises
    ''' ArgumentOutOfRangeException and leaves the current values unchanged, because the check runs
    ''' before any copy.
    ''' </summary>
    Public Property eMatPrGrdMat As Single()
        Get
            Return m_eMatPrGrdMat
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eMatPrGrdMat.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_eMatPrGrdMat, value.Length)
        End Set
    End Property

    Public Property iPrfAendGrd As Short
        Get
            Return m_iPrfAendGrd
        End Get
        Set(value As Short)
            m_iPrfAendGrd = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. Nothing here relates it to iPrfAendGrd.
    ''' </summary>
    Public Property iPrfAendToDo As Short
        Get
            Return m_iPrfAendToDo
        End Get
        Set(value As Short)
            m_iPrfAendToDo = value
        End Set
    End Property

    Public Property iOnlineNr As Short
        Get
            Return m_iOnlineNr
        End Get
        Set(value As Short)
            m_iOnlineNr = value
        End Set
    End Property

    ''' <summary>
    ''' iAnzPos and iAktPos are stored independently. Nothing here keeps iAktPos within the range
    ''' set by iAnzPos, and zero or negative values are accepted for both.
    ''' </summary>
    Public Property iAnzPos As Short
        Get
            Return m_iAnzPos
        End Get
        Set(value As Short)
            m_iAnzPos = value
        End Set
    End Property

    Public Property iAktPos As Short
        Get
            Return m_iAktPos
        End Get
        Set(value As Short)
            m_iAktPos = value
        End Set
    End Property

    Public Property iFensterForm As Short
        Get
            Return m_iFensterForm
        End Get
        Set(value As Short)
            m_iFensterForm = value
        End Set
    End Property

    ''' <summary>
    ''' The only Integer among the scalar numbers. Clone copies it the same way as the Short fields.
    ''' </summary>
    Public Property iJobHandle As Integer
        Get
            Return m_iJobHandle
        End Get
        Set(value As Integer)
            m_iJobHandle = value
        End Set
    End Property

    Public Property iVorhAnbaute As Short
        Get
            Return m_iVorhAnbaute
        End Get
        Set(value As Short)
            m_iVorhAnbaute = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts only a three-element array and copies it element by element into the backing field.
    ''' Because the getter hands out that same field, writes through it are seen by every holder of
    ''' this object.
    ''' </summary>
    Public Property iUmsComAnbaute As Short()
        Get
            Return m_iUmsComAnbaute
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_iUmsComAnbaute.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iUmsComAnbaute, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, with no validation of the value.
    ''' </summary>
    Public Property iBerechGrp As Telbetra.Construction.Services.UserGroup
        Get
            Return m_iBerechGrp
        End Get
        Set(value As Telbetra.Construction.Services.UserGroup)
            m_iBerechGrp = value
        End Set
    End Property

    ''' <summary>
    ''' Wird während der Auftragsbearbeitung geändert.
    ''' </summary>
    Public Property bOnlineTest As Boolean
        Get
            Return m_bOnlineTest
        End Get
        Set(value As Boolean)
            m_bOnlineTest = value
        End Set
    End Property

    ''' <summary>
    ''' 0: Belegname in Unicode-8-Encoding
    ''' </summary>
    ''' <remarks>
    ''' Analog dazu bUnicodeBeleg von WF500-DLL, diese Haupt-DLL hat den Wert aber definiert, bevor die
    ''' Unicode-Erkennung in der DLL implementiert wurde, daher eine eigene Kopie von bUnicodeBeleg, weil
    ''' Zugriffe auf Variable in DLLs extrem teuer sind.
    ''' </remarks>
    Public Property bUnicodeBeleg As Boolean
        Get
            Return m_bUnicodeBeleg
        End Get
        Set(value As Boolean)
            m_bUnicodeBeleg = value
        End Set
    End Property

    ''' <summary>
    ''' Wird nach Auftragswahl im Auswerteklon festgelegt.
    ''' </summary>
    Public Property bAlternativAuswerten As Boolean
        Get
            Return m_bAlternativAuswerten
        End Get
        Set(value As Boolean)
            m_bAlternativAuswerten = value
        End Set
    End Property

    ''' <summary>
    ''' Wird in der Positionsauswahl oder beim Auftragslesen festgelegt.
    ''' </summary>
    Public Property bAlternativPosition As Boolean
        Get
            Return m_bAlternativPosition
        End Get
        Set(value As Boolean)
            m_bAlternativPosition = value
        End Set
    End Property

    Public Property bSingleGriffsitz As Boolean
        Get
            Return m_bSingleGriffsitz
        End Get
        Set(value As Boolean)
            m_bSingleGriffsitz = value
        End Set
    End Property

    ''' <summary>
    ''' A plain stored flag. Reading it has no side effect on the other flags.
    ''' </summary>
    Public Property bBedienSeiteNachWahl As Boolean
        Get
            Return m_bBedienSeiteNachWahl
        End Get
        Set(value As Boolean)
            m_bBedienSeiteNachWahl = value
        End Set
    End Property

    ''' <summary>
    ''' Wird während der Auftragsbearbeitung geändert.
    ''' Siehe auch WZArtikel1.bAufdAusStdNachReihenfolge pro Artikel.
    ''' </summary>
    Public Property bAufdAusStdNachReihenfolge As Boolean
        Get
            Return m_bAufdAusStdNachReihenfolge
        End Get
        Set(value As Boolean)
            m_bAufdAusStdNachReihenfolge = value
        End Set
    End Property

    ''' <summary>
    ''' bNeuePosition and bNeueTypPosition are separate fields. Setting one leaves the other as it
    ''' was.
    ''' </summary>
    Public Property bNeuePosition As Boolean
        Get
            Return m_bNeuePosition
        End Get
        Set(value As Boolean)
            m_bNeuePosition = value
        End Set
    End Property

    Public Property bNeueTypPosition As Boolean
        Get
            Return m_bNeueTypPosition
        End Get
        Set(value As Boolean)
            m_bNeueTypPosition = value
        End Set
    End Property

    Public Property bQusAuftragskopfAusgeben As Boolean
        Get
            Return m_bQusAuftragskopfAusgeben
        End Get
        Set(value As Boolean)
            m_bQusAuftragskopfAusgeben = value
        End Set
    End Property

    ''' <summary>
    ''' A plain stored flag, copied into clones like the others.
    ''' </summary>
    Public Property bKeinPCopy As Boolean
        Get
            Return m_bKeinPCopy
        End Get
        Set(value As Boolean)
            m_bKeinPCopy = value
        End Set
    End Property

    Public Property bGrafikGitterZeichnen As Boolean
        Get
            Return m_bGrafikGitterZeichnen
        End Get
        Set(value As Boolean)
            m_bGrafikGitterZeichnen = value
        End Set
    End Property

    ''' <summary>
    ''' relict, war geplant, wurde nie implementiert
    ''' </summary>
    Public Property bFremdF1 As Boolean
        Get
            Return m_bFremdF1
        End Get
        Set(value As Boolean)
            m_bFremdF1 = value
        End Set
    End Property

    ''' <summary>
    ''' A plain stored flag. None of the shown members reads it to change behaviour.
    ''' </summary>
    Public Property bVersion7 As Boolean
        Get
            Return m_bVersion7
        End Get
        Set(value As Boolean)
            m_bVersion7 = value
        End Set
    End Property

    Public Property b3StandardGlasarten As Boolean
        Get
            Return m_b3StandardGlasarten
        End Get
        Set(value As Boolean)
            m_b3StandardGlasarten = value
        End Set
    End Property

    Public Property bLeseStandard As Boolean
        Get
            Return m_bLeseStandard
        End Get
        Set(value As Boolean)
            m_bLeseStandard = value
        End Set
    End Property

    Public Property bWechselGlasFlgFib As Boolean
        Get
            Return m_bWechselGlasFlgFib
        End Get
        Set(value As Boolean)
            m_bWechselGlasFlgFib = value
        End Set
    End Property

    ''' <summary>
    ''' bFehlerInDatei, bWarnungenInDatei and bHinweiseInDatei are three independent flags. Setting
    ''' one neither sets nor clears the other two.
    ''' </summary>
    Public Property bFehlerInDatei As Boolean
        Get
            Return m_bFehlerInDatei
        End Get
        Set(value As Boolean)
            m_bFehlerInDatei = value
        End Set
    End Property

    Public Property bWarnungenInDatei As Boolean
        Get
            Return m_bWarnungenInDatei
        End Get
        Set(value As Boolean)
            m_bWarnungenInDatei = value
        End Set
    End Property

    Public Property bHinweiseInDatei As Boolean
        Get
            Return m_bHinweiseInDatei
        End Get
        Set(value As Boolean)
            m_bHinweiseInDatei = value
        End Set
    End Property

    ''' <summary>
    ''' Markiert: Bei Lesen Standard (Versionswechsel, Belegwechsel, Auftragsneuladen;
    ''' wird als Neuladungs-Marker nicht beim Laden aus der Journale verwendet!)
    ''' im Grunddatentest eine Änderung festgestellt wurden (für die nicht das
    ''' Standard-Sortiment geändert wurde), danach muss die Atttributmessung
    ''' komplett durchgeführt werden.
    ''' </summary>
    Public Property bGrunddatenChange As Boolean
        Get
            Return m_bGrunddatenChange
        End Get
        Set(value As Boolean)
            m_bGrunddatenChange = value
        End Set
    End Property

    ''' <summary>
    ''' bPreisfindung and bKalkulationsFlagpruefen are stored separately. No setter here changes one
    ''' when the other is set.
    ''' </summary>
    Public Property bPreisfindung As Boolean
        Get
            Return m_bPreisfindung
        End Get
        Set(value As Boolean)
            m_bPreisfindung = value
        End Set
    End Property

    Public Property bKalkulationsFlagpruefen As Boolean
        Get
            Return m_bKalkulationsFlagpruefen
        End Get
        Set(value As Boolean)
            m_bKalkulationsFlagpruefen = value
        End Set
    End Property

    ''' <summary>
    ''' bAufdChangeH and bAufdChangeK are independent flags with no shared logic in this class.
    ''' </summary>
    Public Property bAufdChangeH As Boolean
        Get
            Return m_bAufdChangeH
        End Get
        Set(value As Boolean)
            m_bAufdChangeH = value
        End Set
    End Property

    Public Property bAufdChangeK As Boolean
        Get
            Return m_bAufdChangeK
        End Get
        Set(value As Boolean)
            m_bAufdChangeK = value
        End Set
    End Property

    ''' <summary>
    ''' The four price and text flags for Fenster and Rolladen are stored independently. None is
    ''' reset here when another changes.
    ''' </summary>
    Public Property bFensterPreisNeu As Boolean
        Get
            Return m_bFensterPreisNeu
        End Get
        Set(value As Boolean)
            m_bFensterPreisNeu = value
        End Set
    End Property

    Public Property bFensterTextNeu As Boolean
        Get
            Return m_bFensterTextNeu
        End Get
        Set(value As Boolean)
            m_bFensterTextNeu = value
        End Set
    End Property

    Public Property bRolladenPreisNeu As Boolean
        Get
            Return m_bRolladenPreisNeu
        End Get
        Set(value As Boolean)
            m_bRolladenPreisNeu = value
        End Set
    End Property

    Public Property bRolladenTextNeu As Boolean
        Get
            Return m_bRolladenTextNeu
        End Get
        Set(value As Boolean)
            m_bRolladenTextNeu = value
        End Set
    End Property

    ''' <summary>
    '''    mit bErsetzeLuft wird die Berechnung
    ''' verändert, Werte:
    ''' 1. bErsetzeLuft=false alle normalen Rechnungen
    ''' 2. bErsetzeLuft=true bei der Rückgabe
    '''    des Wertes Null statt Preisermittung.
    ''' Zugriff und Veränderung des Wertes von
    ''' bErsetzeLuft nur in GetDBFPreis
    ''' </summary>
    Public Property bErsetzeLuft As Boolean()
        Get
            Return m_bErsetzeLuft
        End Get
        Set(value As Boolean())
            ' The backing array has five elements, and only a five-element argument is accepted.
            ' Because the getter returns that array, single entries can also be changed through
            ' it, which bypasses this setter and its checks.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_bErsetzeLuft.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_bErsetzeLuft, value.Length)
        End Set
    End Property

    ''' <summary>
    '''    mit bErsetzeLieferArt wird die Berechnung
    ''' verändert, Werte:
    ''' 1. bErsetzeLieferArt=false alle normalen Rechnungen
    ''' 2. bErsetzeLieferArt=true bei der Rückgabe
    '''    des Wertes Null statt Preisermittung.
    ''' Zugriff und Veränderung des Wertes von
    ''' bErsetzeLieferArt nur in GetDBFPreis
    ''' </summary>
    Public Property bErsetzeLieferArt As Boolean()
        Get
            Return m_bErsetzeLieferArt
        End Get
        Set(value As Boolean())
            ' Needs exactly 18 elements. For example, a 17-element array raises
            ' ArgumentOutOfRangeException before anything is copied.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_bErsetzeLieferArt.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_bErsetzeLieferArt, value.Length)
        End Set
    End Property

    ''' <remarks>gipool eigentlich in Services.WinWzAll gesetzt!</remarks>
    Public Property iRolladenauswertung As Short
        Get
            Return m_iRolladenauswertung
        End Get
        Set(value As Short)
            m_iRolladenauswertung = value
        End Set
    End Property

    Public Property iJalousieauswertung As Short
        Get
            Return m_iJalousieauswertung
        End Get
        Set(value As Short)
            m_iJalousieauswertung = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, like the Rolladen and Jalousie counterparts above it.
    ''' </summary>
    Public Property iFliegengitterauswertung As Short
        Get
            Return m_iFliegengitterauswertung
        End Get
        Set(value As Short)
            m_iFliegengitterauswertung = value
        End Set
    End Property

    Public Property iAnzVorSys As Short
        Get
            Return m_iAnzVorSys
        End Get
        Set(value As Short)
            m_iAnzVorSys = value
        End Set
    End Property

    ''' <summary>
    ''' iKantBezLg and iKantBezBrDi accept any Short, including zero and negative values.
    ''' </summary>
    Public Property iKantBezLg As Short
        Get
            Return m_iKantBezLg
        End Get
        Set(value As Short)
            m_iKantBezLg = value
        End Set
    End Property

    Public Property iKantBezBrDi As Short
        Get
            Return m_iKantBezBrDi
        End Get
        Set(value As Short)
            m_iKantBezBrDi = value
        End Set
    End Property

    Public Property bKantelKalkulation As Boolean
        Get
            Return m_bKantelKalkulation
        End Get
        Set(value As Boolean)
            m_bKantelKalkulation = value
        End Set
    End Property

    Public Property bEigenschaftenChange As Boolean
        Get
            Return m_bEigenschaftenChange
        End Get
        Set(value As Boolean)
            m_bEigenschaftenChange = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here increments this number. Any counting is done by callers that read and write the
    ''' property.
    ''' </summary>
    Public Property iBelegLaufNr As Short
        Get
            Return m_iBelegLaufNr
        End Get
        Set(value As Short)
            m_iBelegLaufNr = value
        End Set
    End Property

    Public Property iIdxStd As Short
        Get
            Return m_iIdxStd
        End Get
        Set(value As Short)
            m_iIdxStd = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. This class defines no allowed set of status values.
    ''' </summary>
    Public Property iAuswStatus As Short
        Get
            Return m_iAuswStatus
        End Get
        Set(value As Short)
            m_iAuswStatus = value
        End Set
    End Property

    ''' <summary>
    ''' A three-element table. The setter replaces its contents only when the argument also has
    ''' three elements.
    ''' </summary>
    Public Property iStdFlgSysH As Short()
        Get
            Return m_iStdFlgSysH
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_iStdFlgSysH.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iStdFlgSysH, value.Length)
        End Set
    End Property

    Public Property iStdFlgSysK As Short()
        Get
            Return m_iStdFlgSysK
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_iStdFlgSysK.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iStdFlgSysK, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' The same three-element rule applies here as to iStdFlgSysH and iStdFlgSysK.
    ''' </summary>
    Public Property iSprVar As Short()
        Get
            Return m_iSprVar
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_iSprVar.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iSprVar, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Accepts any two-dimensional AnstrichKalkulation array with 36 elements, so a 9 by 4 array
    ''' passes too, and its elements are placed in row-major order. Array.Copy copies the element
    ''' values themselves if AnstrichKalkulation is a structure, and the references if it is a
    ''' class.
    ''' </summary>
    Public Property tAnstrKalk As AnstrichKalkulation(,)
        Get
            Return m_tAnstrKalk
        End Get
        Set(value As AnstrichKalkulation(,))
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_tAnstrKalk.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_tAnstrKalk, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Char is a value type, so this setter needs no null check. Clone's assignment gives the copy
    ''' its own value.
    ''' </summary>
    Public Property sHolzCbmBezug As Char
        Get
            Return m_sHolzCbmBezug
        End Get
        Set(value As Char)
            m_sHolzCbmBezug = value
        End Set
    End Property

    ''' <summary>
    ''' String setters refuse Nothing but accept an empty string. Every string starts as
    ''' String.Empty except sBelegArtKennung.
    ''' </summary>
    Public Property sSprache2 As String
        Get
            Return m_sSprache2
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sSprache2 = value
        End Set
    End Property

    Public Property sBelegNr As String
        Get
            Return m_sBelegNr
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sBelegNr = value
        End Set
    End Property

    Public Property sVorgangNr As String
        Get
            Return m_sVorgangNr
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sVorgangNr = value
        End Set
    End Property

    ''' <summary>
    ''' Stored independently of sBelegNr and sVorgangNr. No string here is built from another.
    ''' </summary>
    Public Property sLosBelegNr As String
        Get
            Return m_sLosBelegNr
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sLosBelegNr = value
        End Set
    End Property

    Public Property sFertAuftNr As String
        Get
            Return m_sFertAuftNr
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sFertAuftNr = value
        End Set
    End Property

    Public Property sBelegEndung As String
        Get
            Return m_sBelegEndung
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sBelegEndung = value
        End Set
    End Property

    Public Property sBelegPfad As String
        Get
            Return m_sBelegPfad
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sBelegPfad = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the one-character null string the constructor put here. An empty
    ''' string is accepted, which changes Length from 1 to 0.
    ''' </summary>
    Public Property sBelegArtKennung As String
        Get
            Return m_sBelegArtKennung
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sBelegArtKennung = value
        End Set
    End Property

    Public Property sBelegArt As String
        Get
            Return m_sBelegArt
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sBelegArt = value
        End Set
    End Property

    Public Property sBelegArtKey As String
        Get
            Return m_sBelegArtKey
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sBelegArtKey = value
        End Set
    End Property

    Public Property sBereichAft As String
        Get
            Return m_sBereichAft
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sBereichAft = value
        End Set
    End Property

    Public Property sElementKennung As String
        Get
            Return m_sElementKennung
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sElementKennung = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. The Anbau, Rolladen, Jalousie and Fliegengitter strings below are not
    ''' derived from it.
    ''' </summary>
    Public Property sAuswertBasis As String
        Get
            Return m_sAuswertBasis
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sAuswertBasis = value
        End Set
    End Property

    Public Property sAnbauAuswertBasis As String
        Get
            Return m_sAnbauAuswertBasis
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sAnbauAuswertBasis = value
        End Set
    End Property

    Public Property sAnbauPreisTab As String
        Get
            Return m_sAnbauPreisTab
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sAnbauPreisTab = value
        End Set
    End Property

    ''' <summary>
    ''' Rolladen, Jalousie and Fliegengitter each have their own group of three strings. They are
    ''' set one by one, and nothing checks that a group is complete.
    ''' </summary>
    Public Property sRolladenAuswertBasis As String
        Get
            Return m_sRolladenAuswertBasis
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sRolladenAuswertBasis = value
        End Set
    End Property

    Public Property sRolladenPreisTab As String
        Get
            Return m_sRolladenPreisTab
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sRolladenPreisTab = value
        End Set
    End Property

    Public Property sRolladenVorlage As String
        Get
            Return m_sRolladenVorlage
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sRolladenVorlage = value
        End Set
    End Property

    Public Property sJalousieAuswertBasis As String
        Get
            Return m_sJalousieAuswertBasis
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sJalousieAuswertBasis = value
        End Set
    End Property

    Public Property sJalousiePreisTab As String
        Get
            Return m_sJalousiePreisTab
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sJalousiePreisTab = value
        End Set
    End Property

    Public Property sJalousieVorlage As String
        Get
            Return m_sJalousieVorlage
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sJalousieVorlage = value
        End Set
    End Property

    Public Property sFliegengitterAuswertBasis As String
        Get
            Return m_sFliegengitterAuswertBasis
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sFliegengitterAuswertBasis = value
        End Set
    End Property

    Public Property sFliegengitterPreisTab As String
        Get
            Return m_sFliegengitterPreisTab
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sFliegengitterPreisTab = value
        End Set
    End Property

    Public Property sFliegengitterVorlage As String
        Get
            Return m_sFliegengitterVorlage
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sFliegengitterVorlage = value
        End Set
    End Property

    ''' <summary>
    ''' Both temp path strings are stored as given. Nothing checks that they name an existing path
    ''' or that they differ from each other.
    ''' </summary>
    Public Property sPfadTempVergleich As String
        Get
            Return m_sPfadTempVergleich
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sPfadTempVergleich = value
        End Set
    End Property

    Public Property sPfadTempAktuell As String
        Get
            Return m_sPfadTempAktuell
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sPfadTempAktuell = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the copy in two steps. First the constructor creates and initializes all of the
    ''' copy's arrays. Then every field is copied across. Each array in the copy has the same
    ''' declared size as in the source, so each Array.Copy overwrites every element, for example all
    ''' 210 of eMatPrSpr, and the constructor's fill values do not survive.
    ''' </summary>
    Public Function Clone() As DatenV66_V7 Implements ISimpleCloneable(Of DatenV66_V7).Clone
        Dim result As New DatenV66_V7()
        ' result.eMatPrSpr returns the copy's own backing array. Array.Copy fills it directly,
        ' without going through the setter's null and length checks.
        Array.Copy(eMatPrSpr, result.eMatPrSpr, eMatPrSpr.Length)
        Array.Copy(eMatPrGrdMat, result.eMatPrGrdMat, eMatPrGrdMat.Length)
        result.iPrfAendGrd = iPrfAendGrd
        result.iPrfAendToDo = iPrfAendToDo
        result.iOnlineNr = iOnlineNr
        result.iAnzPos = iAnzPos
        result.iAktPos = iAktPos
        result.iFensterForm = iFensterForm
        result.iJobHandle = iJobHandle
        result.iVorhAnbaute = iVorhAnbaute
        Array.Copy(iUmsComAnbaute, result.iUmsComAnbaute, iUmsComAnbaute.Length)
        result.iBerechGrp = iBerechGrp
        ' These seven flags are written straight to the copy's backing fields instead of through
        ' the properties. Those setters only store the value, so the result is the same either
        ' way.
        result.m_bOnlineTest = bOnlineTest
        result.m_bUnicodeBeleg = bUnicodeBeleg
        result.m_bAlternativAuswerten = bAlternativAuswerten
        result.m_bAlternativPosition = bAlternativPosition
        result.m_bSingleGriffsitz = bSingleGriffsitz
        result.m_bBedienSeiteNachWahl = bBedienSeiteNachWahl
        result.m_bAufdAusStdNachReihenfolge = bAufdAusStdNachReihenfolge
        result.bNeuePosition = bNeuePosition
        result.bNeueTypPosition = bNeueTypPosition
        result.bQusAuftragskopfAusgeben = bQusAuftragskopfAusgeben
        result.bKeinPCopy = bKeinPCopy
        result.bGrafikGitterZeichnen = bGrafikGitterZeichnen
        result.bFremdF1 = bFremdF1
        result.bVersion7 = bVersion7
        result.b3StandardGlasarten = b3StandardGlasarten
        result.bLeseStandard = bLeseStandard
        result.bWechselGlasFlgFib = bWechselGlasFlgFib
        result.bFehlerInDatei = bFehlerInDatei
        result.bWarnungenInDatei = bWarnungenInDatei
        result.bHinweiseInDatei = bHinweiseInDatei
        result.bGrunddatenChange = bGrunddatenChange
        result.bPreisfindung = bPreisfindung
        result.bKalkulationsFlagpruefen = bKalkulationsFlagpruefen
        result.bAufdChangeH = bAufdChangeH
        result.bAufdChangeK = bAufdChangeK
        result.bFensterPreisNeu = bFensterPreisNeu
        result.bFensterTextNeu = bFensterTextNeu
        result.bRolladenPreisNeu = bRolladenPreisNeu
        result.bRolladenTextNeu = bRolladenTextNeu
        ' Both flag tables are copied element by element. Changing an entry in the copy leaves the
        ' original's entry untouched, and the other way round.
        Array.Copy(bErsetzeLuft, result.bErsetzeLuft, bErsetzeLuft.Length)
        Array.Copy(bErsetzeLieferArt, result.bErsetzeLieferArt, bErsetzeLieferArt.Length)
        result.iRolladenauswertung = iRolladenauswertung
        result.iJalousieauswertung = iJalousieauswertung
        result.iFliegengitterauswertung = iFliegengitterauswertung
        result.iAnzVorSys = iAnzVorSys
        result.iKantBezLg = iKantBezLg
        result.iKantBezBrDi = iKantBezBrDi
        result.bKantelKalkulation = bKantelKalkulation
        result.bEigenschaftenChange = bEigenschaftenChange
        result.iBelegLaufNr = iBelegLaufNr
        result.iIdxStd = iIdxStd
        result.iAuswStatus = iAuswStatus
        ' The three Short tables get the same element-wise copy, each exactly three elements long.
        Array.Copy(iStdFlgSysH, result.iStdFlgSysH, iStdFlgSysH.Length)
        Array.Copy(iStdFlgSysK, result.iStdFlgSysK, iStdFlgSysK.Length)
        Array.Copy(iSprVar, result.iSprVar, iSprVar.Length)
        ' The AnstrichKalkulation table goes through Utility.Clone rather than Array.Copy. Whether
        ' its elements end up shared or duplicated depends on that method.
        Utility.Clone(Of AnstrichKalkulation)(tAnstrKalk, result.tAnstrKalk)
        result.sHolzCbmBezug = sHolzCbmBezug
        ' These string assignments go through the setters, which cannot throw here because the
        ' source strings are never Nothing. Strings cannot be changed in place, so the original
        ' and the copy may refer to the same string without either affecting the other.
        result.sSprache2 = sSprache2
        result.sBelegNr = sBelegNr
        result.sVorgangNr = sVorgangNr
        result.sLosBelegNr = sLosBelegNr
        result.sFertAuftNr = sFertAuftNr
        result.sBelegEndung = sBelegEndung
        result.sBelegPfad = sBelegPfad
        ' This overwrites the one-character null string the constructor put into the copy, so the
        ' copy carries the source's value.
        result.sBelegArtKennung = sBelegArtKennung
        result.sBelegArt = sBelegArt
        result.sBelegArtKey = sBelegArtKey
        result.sBereichAft = sBereichAft
        result.sElementKennung = sElementKennung
        result.sAuswertBasis = sAuswertBasis
        result.sAnbauAuswertBasis = sAnbauAuswertBasis
        result.sAnbauPreisTab = sAnbauPreisTab
        result.sRolladenAuswertBasis = sRolladenAuswertBasis
        result.sRolladenPreisTab = sRolladenPreisTab
        result.sRolladenVorlage = sRolladenVorlage
        result.sJalousieAuswertBasis = sJalousieAuswertBasis
        result.sJalousiePreisTab = sJalousiePreisTab
        result.sJalousieVorlage = sJalousieVorlage
        result.sFliegengitterAuswertBasis = sFliegengitterAuswertBasis
        result.sFliegengitterPreisTab = sFliegengitterPreisTab
        result.sFliegengitterVorlage = sFliegengitterVorlage
        result.sPfadTempVergleich = sPfadTempVergleich
        result.sPfadTempAktuell = sPfadTempAktuell
        ' The returned instance shares none of the Single, Short or Boolean arrays with the
        ' source.
        Return result
    End Function

End Class
End Namespace
