''' <summary>
''' Holds the shared numeric, character and string codes of the construction program as public
''' module constants, so any code in the project can use them without qualification. Many groups are
''' ordinal codes (1, 2, 3 …) that are compared with =, while others are single-bit flags (&amp;H1,
''' &amp;H2, &amp;H4 …) that are combined with Or and tested with And. A few constants are
''' Or-combinations of flags from their own group. Values are unique only within their group, and
''' several groups reuse the same numbers, so a value has meaning only together with the field or
''' call it belongs to. Constant expressions may refer to constants declared further down, because
''' Visual Basic resolves module constants at compile time and not in declaration order.
''' </summary>
Public Module Const50

    ''' <summary>
    ''' The service codes in this block are unrelated single values (50, 5, 2, 111), not a sequence
    ''' and not bits, so each one has to be matched exactly with =.
    ''' </summary>
    Public Const kiServiceDatumZeit As Short = 50
    Public Const kiServiceKunstSprVar As Short = 5
    Public Const kiServiceMatPrHolzArt As Short = 2
    Public Const kiServicePruefeZusatzprofilZumProfil As Short = 111

    ' Artikel-Lieferbarkeit
    Public Const kyNichtLieferbar As Short = 1

    ' Typ des Dichtungseintrags in Umwandlungs-Tabelle
    Public Const kiDichtBld As Short = 1
    Public Const kiDichtFlg As Short = 2
    Public Const kiDichtGlas As Short = 3
    ''' <summary>
    ''' Set to 8, which is both the number and the highest value of the kiIdxVerweis* indices below
    ''' (1 to 8). That lets it bound a 1-based loop or array that holds one slot per Verweis index.
    ''' Adding a ninth index needs this count raised too.
    ''' </summary>
    Public Const kiAnzVerweisGrd As Short = 8

    'Index der Verweise in Grunddatentabelle
    Public Const kiIdxVerweisBld As Short = 1
    ''' <summary>
    ''' The Verweis indices run 1 to 8 without gaps, so they can address a 1-based array directly.
    ''' kiIdxVerweisBld (1) and kiIdxVerweisFlg (2) have the same numbers as kiDichtBld and
    ''' kiDichtFlg above, but the two groups are separate.
    ''' </summary>
    Public Const kiIdxVerweisFlg As Short = 2
    Public Const kiIdxVerweisSpr As Short = 3
    Public Const kiIdxVerweisPR As Short = 4
    Public Const kiIdxVerweisAufd As Short = 5
    Public Const kiIdxVerweisBasisAufd As Short = 6
    Public Const kiIdxVerweisBldEinl As Short = 7
    Public Const kiIdxVerweisSprFib As Short = 8

    ' Sprossen-Position
    Public Const kiSprosseAussen As Short = 0
    ''' <summary>
    ''' These positions start at 0. A zero-initialised field therefore reads as kiSprosseAussen, and
    ''' an unset value is not told apart from an explicit outer position.
    ''' </summary>
    Public Const kiSprosseInnen As Short = 1
    Public Const kiSprosseSteg As Short = 2

    ' Flügel-Besonderheiten-Griffsitz - Beschlag darstellen
    Public Const kyBesGriffNichtDarstellen As Short = 1
    ''' <summary>
    ''' Only 1 and 2 are defined, so 0 (an unset Short) is neither "show" nor "hide" and falls
    ''' through any test that compares with these two values.
    ''' </summary>
    Public Const kyBesGriffDarstellen As Short = 2

    ' Durchlaufflag-Kennzeichen für FiB
    Public Const kyFlgFibDurchVerglasung As Byte = 0
    ''' <summary>
    ''' These Byte values run 0 to 4 in sequence and are not bit flags. kyFlgFibDurchVerglasung is
    ''' 0, so a freshly cleared Byte field already carries that mode.
    ''' </summary>
    Public Const kyFlgFibDurchRahmen As Byte = 1
    Public Const kyFlgFibProfilweiseLose As Byte = 2
    Public Const kyFlgFibRahmenweiseLose As Byte = 3
    Public Const kyFlgFibKomplettRahmen As Byte = 4

    ' Quellsystem der Profile
    Public Const kiProfilAusRahmensystem As Short = 1

    ' Pospro Sprosse in Darstellung in Skizzen
    Public Const kiSprProfilAussen As Short = 1
    ''' <summary>
    ''' This drawing set starts at 1, while kiSprosseAussen..kiSprosseSteg above start at 0. Aussen
    ''' is therefore 0 in one set and 1 in the other, and a value has to be converted explicitly
    ''' when it moves between them.
    ''' </summary>
    Public Const kiSprProfilInnen As Short = 2
    Public Const kiSprProfilStegRahmen As Short = 3
    Public Const kiSprProfilAlu As Short = 4

    ' Fenster-Besonderheit
    Public Const kiBesArtikel As Short = &H1S     ' Bestehen aus Artikeln
    ''' <summary>
    ''' Each Fenster-Besonderheit is its own power of two, from &amp;H1 up to &amp;H200 (ten bits),
    ''' so any mix fits in one Short. They are tested with And, e.g. (wert And kiBesEmfFile)
    ''' &lt;&gt; 0. The largest positive single bit a Short can still take is &amp;H4000, because
    ''' &amp;H8000S is the negative sign bit.
    ''' </summary>
    Public Const kiBesBearb As Short = &H2S     ' Bestehen aus Profilbearbeitung
    Public Const kiBesOnline As Short = &H4S     ' Online RISS-Konfiguration "vor" Fertigungsbeginn
    Public Const kiBesMaico As Short = &H8S     ' S & K Lüftungstechnik
    Public Const kiBesEmfFile As Short = &H10S    ' EMF-Datei generiert
    Public Const kiBesDxfFile As Short = &H20S    ' DXF-Datei generiert
    Public Const kiBesEBADefExport As Short = &H40S    ' EBADef-Datei generiert
    Public Const kiBesGlasInfo As Short = &H80S    ' GlasInfo (Standard) nicht ausgeschlossen
    Public Const kiBesFullGlasInfo As Short = &H100S   ' FullGlasInfo nicht ausgeschlossen
    Public Const kiBesArbeitsplatzListe As Short = &H200S   ' Listenausgabe für Arbeitsplätze

    ' Segment-Richtung
    Public Const kyAchse As Short = &H0S
    ''' <summary>
    ''' Although written in hex, these are ordinals 0 to 3, not bits. kyGlas (3) equals kyLinks Or
    ''' kyRechts numerically, so a test with And against kyLinks would also match kyGlas; compare
    ''' with = instead.
    ''' </summary>
    Public Const kyLinks As Short = &H1S
    Public Const kyRechts As Short = &H2S
    Public Const kyGlas As Short = &H3S

    ' Überschlag 
    Public Const kyUeberschlagFlg As Byte = 1

    ' Profil-Zusatz
    Public Const kiZusatzProfKbez As Short = 1
    Public Const kiZusatzProfBez As Short = 2

    ' Standardkonstruktionen
    Public Const kiStdkFluegel As Short = 1
    ''' <summary>
    ''' Ordinals 1 to 3 for the standard constructions. The same numbers are used by
    ''' kiEigenZusRahmen and related groups further down for other meanings.
    ''' </summary>
    Public Const kiStdkVerbund As Short = 2
    Public Const kiStdkFib As Short = 3

    ' Verstaerkungs-Kennzeichen
    Public Const kiPrfMitAchsmass As Byte = &H1S
    ''' <summary>
    ''' Declared As Byte but written with the S (Short) type character. The values &amp;H1 and
    ''' &amp;H2 fit a Byte and are separate bits, so both marks can be set together (value 3).
    ''' </summary>
    Public Const kiPrfAufdUeberVerbindung As Byte = &H2S

    ''' <summary>
    ''' The % type character makes the literal an Integer, which is narrowed into the Short constant
    ''' at compile time. The three Stufen run 1 to 3 in sequence.
    ''' </summary>
    Public Const kiVarStufeFa As Short = 1% ' Fassadentechnik
    Public Const kiVarStufeBi As Short = 2% ' Bildschirmkonstruktion
    Public Const kiVarStufeFi As Short = 3% ' Fischkonstruktion

    ' Element-Verbindungsleiste/Klinkschienenprofil Verlauf
    Public Const kyNFvarNut As Short = 1
    Public Const kyNFvarFalz As Short = 2

    ' Element-Verbindungsleiste/Winkelschienenprofil Anpassung
    Public Const kyNFvarInnen As Short = 1
    ''' <summary>
    ''' kyNFvarNut/kyNFvarFalz (Verlauf) and kyNFvarInnen/kyNFvarAussen (Anpassung) share the values
    ''' 1 and 2. The Regenschiene set continues at 3 and 4, so it does not overlap the Winkelschiene
    ''' set, but both overlap the Verlauf set.
    ''' </summary>
    Public Const kyNFvarAussen As Short = 2

    ' Element-Verbindungsleiste/Regenschienenprofil Anpassung
    Public Const kyNFvarLaibungI As Short = 3
    Public Const kyNFvarLaibungA As Short = 4

    ' Verlust flügelweise besetzen Typen
    Public Const kyVarHzulSysFib As Byte = 1
    ''' <summary>
    ''' Byte ordinals 1 to 3 for the Verlust types. 0 is not assigned, so it can only stand for a
    ''' field that has not been set.
    ''' </summary>
    Public Const kyVarHzulSysFlg As Byte = 2
    Public Const kyVarHzulSysSpr As Byte = 3

    ' Verlust-Zulässigkeits-Bereich
    Public Const kiVarHAussen As Short = 1
    ''' <summary>
    ''' The Verlust ranges are powers of two (1, 2, 4), so they can be combined: kiVarHAussen Or
    ''' kiVarHZugehInnen gives 5, and 3 means Aussen together with Innen.
    ''' </summary>
    Public Const kiVarHInnen As Short = 2
    Public Const kiVarHZugehInnen As Short = 4 '06.08.2010 Neu

    'Eigenzusammensetzung
    ' Endleiste-Lage
    Public Const kiEvLgStandard As Short = &H1S
    ''' <summary>
    ''' Seven separate bits from &amp;H1 to &amp;H40 for the Endleiste positions. All of them Or-ed
    ''' together give &amp;H7F = 127, and any subset is checked with And.
    ''' </summary>
    Public Const kiEvLgBldAussen As Short = &H2S
    Public Const kiEvLgAufdAussen As Short = &H4S
    Public Const kiEvLgKastenOben As Short = &H8S
    Public Const kiEvLgBockAufdKurz As Short = &H10S
    Public Const kiEvLgBockBldLang As Short = &H20S
    Public Const kiEvLgBockAufdLang As Short = &H40S


    ' Angebotsdaten
    Public Const kiSeiteLageLinks As Short = &H10S
    ''' <summary>
    ''' The Lage flags use the bits &amp;H10 to &amp;H80, while the kiSeite* numbers below stay
    ''' within 0 to 7 (the low three bits). Because they never overlap, one Short can carry both,
    ''' e.g. kiSeiteLageOben Or kiSeiteOben = &amp;H20 + 3 = 35, and And &amp;H7 recovers the side
    ''' number.
    ''' </summary>
    Public Const kiSeiteLageOben As Short = &H20S
    Public Const kiSeiteLageRechts As Short = &H40S
    Public Const kiSeiteLageUnten As Short = &H80S
    ''' <summary>
    ''' The side numbers follow one another around the outline in the order of their names: Links 1,
    ''' LinksOben 2, Oben 3 … Unten 7, with UntenLinks at 0 to close the ring. The next entry in
    ''' that order is (n + 1) Mod 8. Pure sides get odd numbers and corners get even ones.
    ''' </summary>
    Public Const kiSeiteLinks As Short = 1
    Public Const kiSeiteLinksOben As Short = 2
    Public Const kiSeiteOben As Short = 3
    Public Const kiSeiteObenRechts As Short = 4
    Public Const kiSeiteRechts As Short = 5
    Public Const kiSeiteRechtsUnten As Short = 6
    Public Const kiSeiteUnten As Short = 7
    Public Const kiSeiteUntenLinks As Short = 0

    '''<summary>
    '''Angebot
    '''</summary>
    Public Const kiAngebot As Short = 0
    '''<summary>
    '''Auftrag
    '''</summary>
    Public Const kiAuftrag As Short = 1
    '''<summary>
    '''Fertigung
    '''</summary>
    Public Const kiFertigung As Short = 2
    '''<summary>
    '''Lieferschein
    '''</summary>
    Public Const kiLieferschein As Short = 3
    '''<summary>
    '''Rechnung
    '''</summary>
    Public Const kiRechnung As Short = 4
    '''<summary>
    '''Teilrechnung
    '''</summary>
    Public Const kiTeilrechnung As Short = 5
    '''<summary>
    '''Gutschrift
    '''</summary>
    Public Const kiGutschrift As Short = 6
    ''' <summary>
    ''' kiTyp (7) comes directly after kiGutschrift (6), so the document kinds
    ''' kiAngebot..kiGutschrift cover 0 to 6 and 7 is the first value outside that range.
    ''' </summary>
    Public Const kiTyp As Short = 7

    ''' <summary>
    ''' Profil-Pruefungen
    ''' </summary>
    Public Const kiOhneAufdopplung As Short = 0
    ''' <summary>
    ''' Ordinals 0 to 2 that select a check mode. The Double keAbstandspruefung below is a separate
    ''' tolerance value and not part of this numbering.
    ''' </summary>
    Public Const kiMitAufdopplung As Short = 1
    Public Const kiEingabemass As Short = 2
    Public Const keAbstandspruefung As Double = 0.1

    ''' <summary>
    ''' Meldungs-Status
    ''' </summary>
    Public Const kiStatusMeldung As Short = &H1S
    ''' <summary>
    ''' The message kinds are distinct bits from &amp;H1 to &amp;H20, so one status word can mark
    ''' several output routes at once. The combined constants below are built from these bits.
    ''' </summary>
    Public Const kiDirektMeldung As Short = &H2S
    Public Const kiDateiMeldung As Short = &H4S
    Public Const kiEControlMeldung As Short = &H8S
    Public Const kiExportMeldung As Short = &H10S
    Public Const kiKsMeldung As Short = &H20S
    ''' <summary>
    ''' kiKsMeldung Or kiStatusMeldung = &amp;H20 + &amp;H1 = 33.
    ''' </summary>
    Public Const kiHinweis As Short = (kiKsMeldung Or kiStatusMeldung)
    ''' <summary>
    ''' kiEControlMeldung Or kiStatusMeldung = &amp;H8 + &amp;H1 = 9. A test (wert And
    ''' kiStatusMeldung) &lt;&gt; 0 is true for this value and for kiHinweis.
    ''' </summary>
    Public Const kiKonstruktionsSicherheitsHinweis As Short = (kiEControlMeldung Or kiStatusMeldung)
    ''' <summary>
    ''' kiEControlMeldung Or kiDirektMeldung = &amp;H8 + &amp;H2 = 10. It lacks the kiStatusMeldung
    ''' bit, so a status test with And is false for it while it still shares the EControl bit with
    ''' kiKonstruktionsSicherheitsHinweis.
    ''' </summary>
    Public Const kiTextNrHinweis As Short = (kiEControlMeldung Or kiDirektMeldung)

    ''' <summary>
    ''' Bedienseite
    ''' </summary>
    Public Const kiBedienSeite As Short = 2
    ''' <summary>
    ''' kiBedienSeite (2), kiBedienSystem (3) and kiBedienung (6) are single values, not a run. The
    ''' kiBedienSeite* constants further down are a separate group.
    ''' </summary>
    Public Const kiBedienSystem As Short = 3
    Public Const kiBedienung As Short = 6

    ''' <summary>
    ''' Aktualversion der Loesungswege-Datei
    ''' </summary>
    Public Const kiAnzSpeicherTypes As Short = 65
    ''' <summary>
    ''' The current file layout uses 65 storage types and a buffer length of 10000. The older layout
    ''' below uses 5 and 4000, so code that reads both has to pick the matching pair according to
    ''' the file version.
    ''' </summary>
    Public Const kiPufferlaenge As Short = 10000
    ''' <summary>
    ''' A fixed header length of 8 for the current layout.
    ''' </summary>
    Public Const kiKopfInfoLaenge As Short = 8
    ''' <summary>
    ''' kiSchluesselLaengeX (12) is exactly half of kiSchluesselLaenge (24).
    ''' </summary>
    Public Const kiSchluesselLaenge As Short = 24
    Public Const kiSchluesselLaengeX As Short = 12
    ''' <summary>
    ''' alte Version der Loesungswege-Datei (bis Konstruktion 2.11)
    ''' </summary>
    Public Const kiAnzSpeicherTypes211 As Short = 5
    ''' <summary>
    ''' Together with kiAnzSpeicherTypes211 (5), this buffer length (4000) describes the older
    ''' layout. It is smaller than the current 10000, so a buffer sized by this value cannot hold a
    ''' current record.
    ''' </summary>
    Public Const kiPufferlaenge211 As Short = 4000

    ''' <summary>
    ''' Konstruktion50: Btrieve
    ''' </summary>
    Public Const kiBtrOPEN As Short = &H0S
    ''' <summary>
    ''' These are operation numbers passed to the Btrieve record manager. The gaps in the numbering
    ''' (15 to 21, 24 to 27, 29 to 49) belong to Btrieve operations that are not declared here.
    ''' </summary>
    Public Const kiBtrCLOSE As Short = 1
    Public Const kiBtrINSERT As Short = 2
    Public Const kiBtrUPDATE As Short = 3
    Public Const kiBtrDELETE As Short = 4
    Public Const kiBtrGETEQUAL As Short = 5
    Public Const kiBtrGETNEXT As Short = 6
    Public Const kiBtrGETPREVIOUS As Short = 7
    Public Const kiBtrGETGREATER As Short = 8
    Public Const kiBtrGETGREQ As Short = 9
    Public Const kiBtrGETLT As Short = 10
    Public Const kiBtrGETLTEQ As Short = 11
    Public Const kiBtrGETFIRST As Short = 12
    Public Const kiBtrGETLAST As Short = 13
    Public Const kiBtrCREATE As Short = 14
    Public Const kiBtrGETPOS As Short = 22
    Public Const kiBtrGETDIRECT As Short = 23
    Public Const kiBtrRESET As Short = 28
    ''' <summary>
    ''' In Btrieve, 50 is added to a get operation to read only the key and not the record. For
    ''' example, kiBtrGETEQUAL + kiBtrGETKEY = 55.
    ''' </summary>
    Public Const kiBtrGETKEY As Short = 50
    ' Lock-Modus 
    Public Const kiBtrWAITLOCK As Short = 100
    ''' <summary>
    ''' Lock values are added to a read operation code in the same way: kiBtrGETFIRST +
    ''' kiBtrNOWAITLOCK = 212 reads the first record with a single-record lock that does not wait.
    ''' kiBtrEXKLUSIVMODUS (-4) below is an open mode for kiBtrOPEN, not an operation, and it is
    ''' never added to these codes.
    ''' </summary>
    Public Const kiBtrNOWAITLOCK As Short = 200

    ' Datentyp 
    Public Const kiBtrEXKLUSIVMODUS As Short = -4

    'subsubsection KONSTRUKTION 50 - Datei
    ' Nummer 
    Public Const kiNrWorteDatei As Short = 1
    ''' <summary>
    ''' The file numbers are not contiguous: 2, 27 to 30, 32 to 34 and 39 are not declared. Several
    ''' names share one number where a group start coincides with its first member.
    ''' </summary>
    Public Const kiNrSD0Datei As Short = 3
    Public Const kiNrAuftragsDatei As Short = 4
    ''' <summary>
    ''' kiNrProfilHolz and kiNrHolzSH1 are both 5, so the group start doubles as its first file. The
    ''' Holz files then follow as SHn = kiNrProfilHolz + n - 1 (SH6 = 10), with XH0 at 11.
    ''' </summary>
    Public Const kiNrProfilHolz As Short = 5
    Public Const kiNrHolzSH1 As Short = 5
    Public Const kiNrHolzSH2 As Short = 6
    Public Const kiNrHolzSH3 As Short = 7
    Public Const kiNrHolzSH4 As Short = 8
    Public Const kiNrHolzSH5 As Short = 9
    Public Const kiNrHolzSH6 As Short = 10
    Public Const kiNrHolzXH0 As Short = 11
    ''' <summary>
    ''' kiNrProfilKunst and kiNrKunstPG1 are both 12. The Kunst files follow as PGn =
    ''' kiNrProfilKunst + n - 1 (PG5 = 16), and SPK comes next at 17.
    ''' </summary>
    Public Const kiNrProfilKunst As Short = 12
    Public Const kiNrKunstPG1 As Short = 12
    Public Const kiNrKunstPG2 As Short = 13
    Public Const kiNrKunstPG3 As Short = 14
    Public Const kiNrKunstPG4 As Short = 15
    Public Const kiNrKunstPG5 As Short = 16
    Public Const kiNrKunstSPK As Short = 17
    Public Const kiNrRolladen As Short = 18
    ''' <summary>
    ''' kiNrGlasDatei and kiNrGlasGL1 are the same number (19), and GL2 follows at 20.
    ''' </summary>
    Public Const kiNrGlasDatei As Short = 19
    Public Const kiNrGlasGL1 As Short = 19
    Public Const kiNrGlasGL2 As Short = 20
    ''' <summary>
    ''' The Beschlag files start at BS0, so BSn = kiNrBeschlagBS0 + n (BS3 = 24).
    ''' </summary>
    Public Const kiNrBeschlagBS0 As Short = 21
    Public Const kiNrBeschlagBS1 As Short = 22
    Public Const kiNrBeschlagBS2 As Short = 23
    Public Const kiNrBeschlagBS3 As Short = 24
    Public Const kiNrSprImGls As Short = 25
    Public Const kiNrFormDatei As Short = 26
    Public Const kiNrTypListe As Short = 31
    Public Const kiNrMaterialPLS As Short = 35
    Public Const kiNrKuStaArt As Short = 36
    Public Const kiNrBermodus As Short = 37
    Public Const kiNrHandelPreistab As Short = 38
    Public Const kiNrTempDatei As Short = 40
    Public Const kiNrBesOart As Short = 41
    Public Const kiNrRDINF As Short = 42
    Public Const kiNrMaschSysDatei As Short = 43


    ' Konstruktion50: DO-Nummer Lesemodul
    Public Const kiDoLesenProfGrpSerie As Short = 1000I  ' Profil-Gruppen-Serien
    Public Const kiDoLesenSysRahmen As Short = 1001I  ' Rahmen-Systeme
    Public Const kiDoLesenSysFluegel As Short = 1002I  ' Flügel-Systeme
    Public Const kiDoLesenSysSprVariante As Short = 1003I  ' Sprossen-Varianten
    Public Const kiDoLesenSysVsRahmen As Short = 1004I  ' Vorsatzrahmen-Systeme
    Public Const kiDoLesenSysElemVerb As Short = 1005I  ' Element-Verbindung-Systeme
    Public Const kiDoLesenSysErker As Short = 1006I  ' Erker-Systeme
    Public Const kiDoLesenSysSprTypen As Short = 1007I  ' Sprossentypen
    Public Const kiDoLesenSysZusatzprofil As Short = 1008I  ' Zusatzprofile
    Public Const kiDoLesenSysRolladen As Short = 1009I  ' Rolladen-Systeme
    Public Const kiDoLesenSysAnsOben As Short = 1010I  ' Rolladen- Ansetzen Oben System
    Public Const kiDoLesenSysAnsUnten As Short = 1011I  ' Rolladen- Ansetzen Unten System
    Public Const kiDoLesenSysKasten As Short = 1012I  ' Kasten-Systeme
    Public Const kiDoLesenSysPanzer As Short = 1013I  ' Panzer-Systeme
    Public Const kiDoLesenSysBedienung As Short = 1014I  ' Bedienung
    Public Const kiDoLesenSysVarFlgInnen As Short = 1015I  ' variabel zulässige Flügelsysteme innen
    Public Const kiDoLesenSysVarFlgAussen As Short = 1016I  ' variabel zulässige Flügelsysteme außen
    Public Const kiDoLesenSysVarBldInnen As Short = 1017I  ' variabel zulässige Blendrahmensysteme innen
    ''' <summary>
    ''' The Jalousie and Fliegengitter entries come in pairs: Jalousie takes the even number and
    ''' Fliegengitter the next odd one, from 1018/1019 up to 1024/1025.
    ''' </summary>
    Public Const kiDoLesenSysJalousie As Short = 1018I  ' Jalousie-Systeme
    Public Const kiDoLesenSysFliegengitter As Short = 1019I  ' Fliegengitter-Systeme
    Public Const kiDoLesenSysAusfJalousie As Short = 1020I  ' Ausführungen Jalousie
    Public Const kiDoLesenSysAusfFliegengitter As Short = 1021I  ' Ausführungen Fliegengitter
    Public Const kiDoLesenBedArtJalousie As Short = 1022I  ' Bedienarten Jalousie
    Public Const kiDoLesenBedArtFliegengitter As Short = 1023I  ' Bedienarten Fliegengitter
    Public Const kiDoLesenFarbeJalousie As Short = 1024I  ' Jalousie - variable Anstrichfarbe Innenseite
    Public Const kiDoLesenFarbeFliegengitter As Short = 1025I  ' Fliegengitter - variable Anstrichfarbe Innenseite
    Public Const kiDoLesenKasten As Short = 1026I  ' Kasten - zulässige Rolladen- Kastensysteme
    Public Const kiDoLesenSysKastenVergleichGrd As Short = 1027I  ' Kasten - Verglichsetzung Rolladen- und Kastensysteme

    ' Standardmeldung Gruppe
    Public Const kiStMGrpPos As Short = 10
    ''' <summary>
    ''' The Gruppe values step by 10 (10 to 70). The Stufe values 1 to 9 below fit into one decade,
    ''' so a sum such as kiStMGrpFlg + kiStMStuGlas = 38 stays below the next group at 40.
    ''' </summary>
    Public Const kiStMGrpBld As Short = 20
    Public Const kiStMGrpFlg As Short = 30
    Public Const kiStMGrpGlas As Short = 40
    Public Const kiStMGrpRoll As Short = 50
    Public Const kiStMGrpJ As Short = 60
    Public Const kiStMGrpF As Short = 70

    ' Standardmeldung Stufe
    Public Const kiStMStuPos As Short = 1
    ''' <summary>
    ''' The Stufen run 1 to 9 without gaps. The entries ending in U or Vb come directly after the
    ''' Stufe they extend, e.g. Feld 5, FeldU 6, FeldVb 7.
    ''' </summary>
    Public Const kiStMStuPosU As Short = 2
    Public Const kiStMStuEle As Short = 3
    Public Const kiStMStuEleU As Short = 4
    Public Const kiStMStuFeld As Short = 5
    Public Const kiStMStuFeldU As Short = 6
    Public Const kiStMStuFeldVb As Short = 7
    Public Const kiStMStuGlas As Short = 8
    Public Const kiStMStuGlasVb As Short = 9

    ' "Innen"-Standardmeldung
    Public Const kiStMKunstProfilDicke As Short = 1   ' "NK-Profildicke != Vorgabemass"
    Public Const kiStMKunstVerstVar As Short = 2   ' "Verstärkungsvariante nicht zulässig"
    Public Const kiStMBldWechselteile As Short = 3   ' "BW-Teile nur zulässig im Umweg-Modus"
    Public Const kiStMBldEckVbWschiene As Short = 4   ' "EV-Winkelschiene nicht zulässig bei..."
    Public Const kiStMBldEckVbAeIr As Short = 5   ' "EV AeIr von Winkelschiene benötigt"
    Public Const kiStMBldFalzwechsel As Short = 6   ' "BW-Profil zu falzfrei transformieren"
    Public Const kiStMNichtLieferbar As Short = 7   ' Artikel nicht lieferbar
    Public Const kiStMBldMontagemass As Short = 8   ' EV ohne Montagemass nicht richtig
    Public Const kiStMBldLichtzugabe As Short = 9   ' "Bld-Fib mit Lichtzugabe und Verstärkung"
    Public Const kiStMBldAussenProfil As Short = 10   ' "EV Vorsatzreihenfolge korrigieren"
    Public Const kiStMBldEckVerb As Short = 11   ' "Bitte EV erst nach Sprosse ändern"
    Public Const kiStMBldSegm As Short = 12   ' "Aufdopplung von Bogenteil kann nicht entfernt..."
    Public Const kiStMAufdAnschluss As Short = 13   ' "Autom AeIr Bld bei geänderter Aufd löschen"
    Public Const kiStMPfFalzwechselIA As Short = 14   ' "AeIr Pfosten nicht konstruierbar auf..."
    Public Const kiStMBldFalzwechselIA As Short = 15   ' "AeIr Bld mit FiB kann nicht konstruiert werden"
    Public Const kiStMKunstZulBldSys As Short = 16       ' "Bld-System art-zul nicht zulässig"
    Public Const kiStMKunstZulFlgSysDichtVergl As Short = 17       ' "Flg-System Dicht.- und Vergl.art-zul nicht zulässig"
    Public Const kiStMKunstZulFlgSysBesSpr As Short = 18       ' "Flg-System BesSpr nicht zulässig"
    Public Const kiStMKunstBeschlagAnProfil As Short = 19       ' "Beschlag am Profil passt nicht"
    Public Const kiStMRollSystem As Short = 20        ' Rolladen-System nicht beherrschbar
    Public Const kiStMRollFuehrung As Short = 21        ' Rollladenschiene abschneiden
    ''' <summary>
    ''' From 22 to 29 the left/right messages come in pairs, with the left code even and the right
    ''' code one higher. The matching kiSta* status codes further down (5062 to 5070) are exactly
    ''' 5040 higher than the codes 22 to 30.
    ''' </summary>
    Public Const kiStMLiRahmenL As Short = 22        ' Lichten-Rahmen Breite links zu klein
    Public Const kiStMLiRahmenR As Short = 23        ' Lichten-Rahmen Breite links zu klein
    Public Const kiStMSiFuehrungL As Short = 24        ' Sichtbare Führung links
    Public Const kiStMSiFuehrungR As Short = 25        ' Sichtbare Führung rechts
    Public Const kiStMNippelRahmenL As Short = 26        ' Nippelmaß (Überlappung) links
    Public Const kiStMNippelRahmenR As Short = 27        ' Nippelmaß (Überlappung) rechts
    Public Const kiStMFuehrAussenL As Short = 28        ' Führungsmaß Aussenseite links
    Public Const kiStMFuehrAussenR As Short = 29        ' Führungsmaß Aussenseite rechts
    Public Const kiStMUeberlappFuehrung As Short = 30        ' Überlappung
    Public Const kiStMSiFuehrungPfKoppL As Short = 31        ' Sichtb. Führung Pf. Kopplung links
    Public Const kiStMSiFuehrungPfKoppR As Short = 32        ' Sichtb. Führung rechts
    ''' <summary>
    ''' Codes 33 to 36 are 5038 lower than their kiSta* counterparts (5071 to 5074), not 5040 as for
    ''' 22 to 30, so the two groups cannot be converted with one fixed offset.
    ''' </summary>
    Public Const kiStMKeinKasten As Short = 33        ' Keinen Kasten erzeugt'
    Public Const kiStMKeinPanzerSystem As Short = 34        ' Kein Panzersystem gewählt
    Public Const kiStMKeineBedienung As Short = 35        ' extra Bedienung gewählt,
    Public Const kiStMDickeUngleich As Short = 36        ' Gesamtdicke ungleich
    ''' <summary>
    ''' The numbering jumps from 36 to 49, and later 66 to 69, 71 to 79, 88, 89 and 91 to 97 are
    ''' also unused. A new message needs a value that is not already taken, because duplicates could
    ''' not be told apart.
    ''' </summary>
    Public Const kiStMBeschlagExist As Short = 49   ' "Beschlag existiert für das System nicht"
    Public Const kiStMBeschlagPrfFIB As Short = 50   ' "Beschlag hat einen negativen LfM in der FiB"
    Public Const kiStMBeschlagPrfBrHoe As Short = 51   ' "Laut Beschlag passt die Flügeldimension nicht"
    Public Const kiStMBeschlagGriffsitz As Short = 52   ' "Laut Beschlag passt die Griffposition nicht"
    Public Const kiStMBeschlagFalz As Short = 53   ' "Laut Beschlag ist die Falzweite falsch"
    Public Const kiStMFlgSystemExist As Short = 54   ' "Laut Beschlag ist kein Flügelsystem da"
    Public Const kiStMFlgInichtOk As Short = 55   ' "Inichtöffnende Seite ist eingelassen"
    Public Const kiStMFlgEckVerb As Short = 56   ' "Flügel-EV..."
    Public Const kiStMFlgSegm As Short = 57   ' "Aufdopplung von Bogenteil kann nicht entfernt..."
    Public Const kiStMFlgPrfGlas As Short = 58   ' "Glas ist in einem dynamischen Profil eingesetzt!"
    Public Const kiStMEinlAnschluss As Short = 59   ' "Autom AeIr Fli löschen"
    Public Const kiStMBldEinlAnschluss As Short = 60   ' "Autom AeIr Bldeinl löschen"
    Public Const kiStMFlgPreistabelle As Short = 61   ' "keine Preistabelle für Flügelsystem"
    Public Const kiStMFlgEckVbAeIr As Short = 62   ' "FlgEckVb AeIr von Winkelschiene benötigt"
    Public Const kiStMFlgBearbeitenFF As Short = 63   ' "Flg-Profil-Füllung kann nicht bearbeitet"
    Public Const kiStMEinlHDHZ As Short = 64   ' "Einleger: Kein Anschluss an ...H, erlaubt"
    Public Const kiStMBldEinlHDHZ As Short = 65   ' "Bldeinleger: Kein Anschluss an ...H, erlaubt"
    Public Const kiStMVerglasung As Short = 70   ' "Keine VG-Preistabelle für Verglasung"
    ''' <summary>
    ''' Glass-related messages occupy 80 to 87. Codes 80, 81, 82, 83 and 85 have no text comment, so
    ''' only their names describe them.
    ''' </summary>
    Public Const kiStMGlasModell As Short = 80
    Public Const kiStMGlasPrfStd As Short = 81
    Public Const kiStMGlasPrfSo1 As Short = 82
    Public Const kiStMGlasPrfSo2 As Short = 83
    Public Const kiStMGlasSprossen As Short = 84   ' "Sprossen sind nicht erlaubt"
    Public Const kiStMGlasSonderErlaubnis As Short = 85
    Public Const kiStMGlasProduktNotValid As Short = 86   ' "Glas ist ungültig"
    Public Const kiStMGlasProduktAustausch As Short = 87   ' "Dieses Glas ist nicht mehr im Sortiment"
    Public Const kiStMMinMaxJF As Short = 90
    Public Const kiStMSprDicke245 As Short = 98   ' Sprosse muss rund sein
    Public Const kiStMBldVarProfilBreite As Short = 99   ' Profil var von Höhe nicht zulässig
    Public Const kiStMBldEinlPruefen As Short = 100  ' Bld-Einleger bei StdK umzusetzen ungenügend!
    Public Const kiStMSprSegm As Short = 101  ' Sprosse entfernen
    Public Const kiStMVentNurHolzBeiU As Short = 102  ' Vent Holzflügel UP nicht möglich
    Public Const kiStMNichtLieferbarHinweis As Short = 103  ' Artikel nicht lieferbar
    ''' <summary>
    ''' The Statik messages 104 to 106 and 108 sit 8136 below their kiStaStatik* status codes (8240
    ''' to 8244), while kiStMPfBreitenU (107) matches kiStaPfBreitenU (8243) with the same offset.
    ''' </summary>
    Public Const kiStMStatikFlgGrDia As Short = 104
    Public Const kiStMStatikIx As Short = 105
    Public Const kiStMStatikIy As Short = 106
    Public Const kiStMPfBreitenU As Short = 107
    Public Const kiStMStatikAufbauNr As Short = 108
    Public Const kiStMFertigbreite As Short = 109
    Public Const kiStM2PktBockpfosten As Short = 110
    Public Const kiStMKunstZulAufdSys As Short = 111
    Public Const kiStMKunstBeschlagAmProfil As Short = 112
    Public Const kiStMEinzeltyp As Short = 113
    Public Const kiStMPfostensystemMitBgrp As Short = 114
    Public Const kiStMKunstBeschlagEinstFlg As Short = 115

    ''' <summary>
    ''' These Do codes run from 7001 to 7024 without a gap. The 7000 range is kept apart from the
    ''' 1000, 2000 to 6000 and 8000 blocks of the other Do numbers.
    ''' </summary>
    Public Const kiDoLesenZusatzprofil As Short = 7001   ' Zusatzprofile 
    Public Const kiDoLesenDichtung As Short = 7002   ' Verbundtabelle Dichtungen
    Public Const kiDoLesenVersiegelung As Short = 7003   ' Verbundtabelle Versiegelungen
    Public Const kiDoLesenVerglTabelle As Short = 7004   ' Verglasung - Preise aus Tabelle lesen
    Public Const kiDoLesenVerstaerkung As Short = 7005
    Public Const kiDoLesenRabatt As Short = 7006   ' spez.  Rabatte lesen
    Public Const kiDoLesenAusfuehrung As Short = 7007   ' Prof-Ausf. Abgleich Kunst - Holz
    Public Const kiDoLesenFormel As Short = 7008   ' Wert einer Formel lesen
    Public Const kiDoLesenVorbelegung As Short = 7009   ' Besondere Vorbelegungen lesen
    Public Const kiDoLesenGrenzmasseKasten As Short = 7010   ' Unzulässige oder optimierte Größen bei Kasten lesen
    ''' <summary>
    ''' Codes 7011 and 7012 are checks rather than read requests; they sit inside the read block and
    ''' share its numbering.
    ''' </summary>
    Public Const kiDoPruefenPanzersystemKasten As Short = 7011   ' Abgleich zulässiger Kombinationen von Rolladen-Kasten-Rohrpanzer für gegebenes Rolladensystem erzwingen
    Public Const kiDoPruefenPanzerKasten As Short = 7012   ' Abgleich ob diese Kombination generell beherrschbar 
    Public Const kiDoLesenProfileKasten As Short = 7013   ' Rollladen- Profile für den KASTEN
    Public Const kiDoLesenKastenProfil As Short = 7014   ' Rolladen- Kasten-Profile und deren Varietät
    Public Const kiDoLesenBedienung As Short = 7015   ' Rolladen- Bedienung
    Public Const kiDoLesenProfilePanzer As Short = 7016   ' Rolladen- Profile für den PANZER
    Public Const kiDoLesenPanzerProfil As Short = 7017   ' Rolladen- Panzer-Profile und deren Varietät
    Public Const kiDoLesenAusfuehrungText As Short = 7018   ' Infodatenbank Ausführung Detail Rolladen / Jalousie / Fliegengitter
    Public Const kiDoLesenRabattsatz As Short = 7019   ' Angebotsrabatte
    Public Const kiDoLesenVerstaerkungKasten As Short = 7020   ' Verstärkungs-Tabelle für die Kästen
    Public Const kiDoLesenStulpVariante As Short = 7021   ' Stulpvariante und dessen Rahmenartikel
    Public Const kiDoLesenFalzKz As Short = 7022   ' versetzte Falzseite
    Public Const kiDoLesenVerweistabelle As Short = 7023   ' Verweistabelle lesen
    Public Const kiDoLesenVerstTabBeschlag As Short = 7024   ' Verstärkungstabelle Beschläge lesen

    ''' <summary>
    ''' The error numbers are fixed Short values that are compared exactly. 70 and 94 to 99 form one
    ''' block, 184 and 185 sit next to each other, and 804, 3080 and 405 stand alone.
    ''' </summary>
    Public Const kiErrRanDateiGesperrt As Short = 70I
    Public Const kiErrRueckgabeDatei As Short = 94I
    Public Const kiErrServerfehler As Short = 95I
    Public Const kiErrDatenInhalt As Short = 96I
    Public Const kiErrDateilaengeNull As Short = 97I
    Public Const kiErrBenutzer As Short = 99I
    Public Const kiErrBtrSatzGesperrt As Short = 184I
    Public Const kiErrBtrDateiGesperrt As Short = 185I
    Public Const kiErrKeinePreisfindung As Short = 804I

    Public Const kiErrSprAufgeklebtDaNichtda As Short = 3080I

    Public Const kiQuPRSungueltigBeenden As Short = 405I

    ''' <summary>
    ''' Ordinals 1 to 6 for the kinds of Leisten. The order here (Fuehrungsleiste last at 6) differs
    ''' from the kiDoLesenLeisteRol* read codes, where Fuehr comes first at 5001.
    ''' </summary>
    Public Const kiZusatzleiste As Short = 1I
    Public Const kiAufsatzleiste As Short = 2I
    Public Const kiZubehoer As Short = 3I
    Public Const kiAbrollprofil As Short = 4I
    Public Const kiFlatterleiste As Short = 5I
    Public Const kiFuehrungsleiste As Short = 6I


    ''' <summary>
    ''' kiLinks (32, &amp;H20) and kiRechts (128, &amp;H80) are single bits. They do not match
    ''' kiSeiteLageLinks (16) and kiSeiteLageRechts (64) from the Angebotsdaten block, so the two
    ''' sets must not be mixed.
    ''' </summary>
    Public Const kiLinks As Short = 32S
    Public Const kiRechts As Short = 128S

    ''' <summary>
    ''' kiLinks Or kiRechts = 32 + 128 = 160. A centred value therefore passes both (wert And
    ''' kiLinks) &lt;&gt; 0 and (wert And kiRechts) &lt;&gt; 0. When the three cases have to be told
    ''' apart, test for kiMittig with = first.
    ''' </summary>
    Public Const kiMittig As Short = (kiLinks Or kiRechts)

    ''' <summary>
    ''' These are Char constants ("0"c to "3"c), so they compare against a Char or a one-letter
    ''' String, not against the numbers 0 to 3.
    ''' </summary>
    Public Const ksMontagemass As Char = "0"c
    Public Const ksMauerwerklichtmass As Char = "1"c
    Public Const ksNutmass As Char = "2"c
    Public Const ksGleicheLichte As Char = "3"c
    ''' <summary>
    ''' kiOhneSonstiges (0) and kiAlles (1) are a two-value switch. 0 is also the value of an unset
    ''' Short.
    ''' </summary>
    Public Const kiOhneSonstiges As Short = 0I
    Public Const kiAlles As Short = 1I

    ''' <summary>
    ''' Ordinals 1 to 4. The ksSitz* values that follow are Strings ("1" to "3") and are compared as
    ''' text, not as numbers.
    ''' </summary>
    Public Const kiAussen As Short = 1
    Public Const kiRohbaulicht As Short = 2
    Public Const kiRohbau As Short = 3
    Public Const kiAussenMitEinstand As Short = 4
    Public Const ksSitzGleicheLichte As String = "1"
    Public Const ksSitzMittigOhneLuft As String = "2"
    Public Const ksSitzBlendrahmenAussen As String = "3"

    ' Dokonst-Fehlersignale
    Public Const kiDoEingabeFehler As Short = 500I
    ''' <summary>
    ''' The three Do signals are spaced by 50 (500, 550, 600) and are compared exactly.
    ''' </summary>
    Public Const kiDoHinweisgeben As Short = 550I
    Public Const kiDoBenutzerAbfrage As Short = 600I
    '*******  17.07.97 Neue Const. ***********************************
    Public Const kiListeSystem As Short = 1
    ''' <summary>
    ''' The list codes are not contiguous: 1 to 3 come first and 68 to 70 follow.
    ''' </summary>
    Public Const kiListeFuehrung As Short = 2
    '*******************************
    Public Const kiListeMasse As Short = 3
    Public Const kiListeNut As Short = 68
    Public Const kiListeMontage As Short = 69
    Public Const kiListeMauerLicht As Short = 70

    ' Glasbestimmungs-Modus
    Public Const kiEingabeGlasart As Short = 0
    ''' <summary>
    ''' The modes run 0 to 3, and kiEingabeGlasart is 0, so a zero-initialised mode field selects
    ''' it.
    ''' </summary>
    Public Const kiFolgeglasbestimmung As Short = 1
    Public Const kiEinlesenPosition As Short = 2
    Public Const kiPruefenGlasart As Short = 3

    ' Glas-Typen
    Public Const kiGlasNichtGefunden As Short = 0
    ''' <summary>
    ''' The glass types run 0 to 6 with kiGlasNichtGefunden at 0, so a zero result or an unset
    ''' variable reads as "not found". Standard, Sandwich and Sonder (1 to 3) have the same numbers
    ''' as kiStandardglas, kiSandwich and kiSonderglas further down.
    ''' </summary>
    Public Const kiGlasStandard As Short = 1
    Public Const kiGlasSandwich As Short = 2
    Public Const kiGlasSonder As Short = 3
    Public Const kiGlasFuellung As Short = 4
    Public Const kiGlasProdukt As Short = 5
    Public Const kiGlasFertigFuellung As Short = 6


    ''' <summary>
    ''' Konstruktion50: Preistabellen
    ''' </summary>
    ''' <summary>
    ''' Preistab-Exit-Codes: Übereinstimmung von Exit-Code und Meldungs-Nr
    ''' </summary>
    Public Const kiPrtabOk As Short = 1I
    ''' <summary>
    ''' kiPrtabOk (1) and kiPrtabNurBreite (64) lie outside the form codes 4 to 24, which are all
    ''' multiples of 4.
    ''' </summary>
    Public Const kiPrtabNurBreite As Short = 64I
    Public Const kiPrtabKreise As Short = &H4S
    Public Const kiPrtabHalbkreise As Short = &H8S
    ''' <summary>
    ''' The form codes are compared with =. Numerically, kiPrtabRundbogen (12) equals kiPrtabKreise
    ''' Or kiPrtabHalbkreise, kiPrtabKorbbogen (20) equals kiPrtabSegmentbogen Or kiPrtabKreise, and
    ''' kiPrtabRundecken (24) equals kiPrtabSegmentbogen Or kiPrtabHalbkreise, so a bit test against
    ''' kiPrtabKreise would also match Rundbogen and Korbbogen.
    ''' </summary>
    Public Const kiPrtabRundbogen As Short = &HCS
    Public Const kiPrtabSegmentbogen As Short = &H10S
    Public Const kiPrtabKorbbogen As Short = &H14S
    Public Const kiPrtabRundecken As Short = &H18S
    ''' <summary>
    ''' The three end codes 208 to 210 are consecutive and sit among the Preistab codes.
    ''' </summary>
    Public Const kiErrDObeenden As Short = 208I
    Public Const kiErrUPbeenden As Short = 209I
    Public Const kiErrEXEbeenden As Short = 210I
    ''' <summary>
    ''' The 8000 read codes run to 8012. 8001 is not missing: it is declared further down as
    ''' kiDoLesenPosition.
    ''' </summary>
    Public Const kiDoLesenGrunddaten As Short = 8000
    Public Const kiDoLesenGlasart As Short = 8002
    Public Const kiDoLesenBeschlag As Short = 8003
    Public Const kiDoLesenBeschlagsArt As Short = 8004
    Public Const kiDoLesenTypliste As Short = 8005
    Public Const kiDoLesenArtikel As Short = 8006
    Public Const kiDoLesenSkizze As Short = 8007
    Public Const kiDoLesenForm As Short = 8008
    Public Const kiDoLesenMenDatei As Short = 8009
    Public Const kiDoLesenMatPLS As Short = 8010
    Public Const kiDoLesenSUM As Short = 8011
    Public Const kiDoLesenPreistabelle As Short = 8012
    ''' <summary>
    ''' Codes from 3000 up are grouped under kiDoLesenLpMit and codes from 3500 up under
    ''' kiDoLesenLpOhne. This mirrors the 2000/2500 split of the kiDoLesenQs* codes.
    ''' </summary>
    Public Const kiDoLesenLpMit As Short = 3000S
    Public Const kiDoLesenLpAufdInnen As Short = 3012S
    Public Const kiDoLesenLpBldInnen As Short = 3022S
    Public Const kiDoLesenLpFlgAussen As Short = 3031S
    Public Const kiDoLesenLpFlgInnen As Short = 3032S
    Public Const kiDoLesenLpVbFlgAussen As Short = 3040S
    Public Const kiDoLesenLpEinlFlgAussen As Short = 3051S
    Public Const kiDoLesenLpEinlBldAussen As Short = 3052S
    Public Const kiDoLesenLpElemVerb As Short = 3080S
    Public Const kiDoLesenLpOhne As Short = 3500S
    Public Const kiDoLesenLpBldAussen As Short = 3521S
    Public Const kiDoLesenLpBldInnenOhne As Short = 3522S
    Public Const kiDoLesenLpNutfalz As Short = 3523S
    ''' <summary>
    ''' Written without a type character, so the literal is an Integer that is narrowed to Short.
    ''' The value 3621 behaves the same as its S-suffixed neighbours.
    ''' </summary>
    Public Const kiDoLesenLpVsRahmenAussen As Short = 3621
    Public Const kiDoLesenLpVsRahmenInnen As Short = 3622S
    ''' <summary>
    ''' The Leisten read codes start at 5000 and run to 5005 for Rolladen. The Stulp, Glas, Fuell,
    ''' sonstige and Zusatzteile codes continue at 5010 to 5014.
    ''' </summary>
    Public Const kiDoLesenLeisteRol As Short = 5000S
    Public Const kiDoLesenLeisteRolFuehr As Short = 5001S
    Public Const kiDoLesenLeisteRolZusatz As Short = 5002S
    Public Const kiDoLesenLeisteRolAufsatz As Short = 5003S
    Public Const kiDoLesenLeisteRolAbroll As Short = 5004S
    Public Const kiDoLesenLeisteRolFlatter As Short = 5005S
    Public Const kiDoLesenLeisteStulp As Short = 5010S
    Public Const kiDoLesenLeisteGlas As Short = 5011S
    Public Const kiDoLesenLeisteFuell As Short = 5012S
    Public Const kiDoLesenSonstigeLeiste As Short = 5013S
    Public Const kiDoLesenZusatzteile As Short = 5014S
    ''' <summary>
    ''' The Alu read codes use the 6000 block. 6006 is not declared between kiDoLesenAluStockabd
    ''' (6005) and kiDoLesenAluGlashalte (6007).
    ''' </summary>
    Public Const kiDoLesenAlu As Short = 6000S
    Public Const kiDoLesenAluWinkelschiene As Short = 6001S
    Public Const kiDoLesenAluRegenschieneF As Short = 6002S
    Public Const kiDoLesenAluRegenschieneT As Short = 6003S
    Public Const kiDoLesenAluKlinkschiene As Short = 6004S
    Public Const kiDoLesenAluStockabd As Short = 6005S
    Public Const kiDoLesenAluGlashalte As Short = 6007S
    Public Const kiDoLesenAluStegSpr As Short = 6008S
    Public Const kiDoLesenAluStegOhne As Short = 6009S
    ''' <summary>
    ''' kiDoBerechnungPosition (400) and kiDoTuerblattKonflikt (401) are consecutive, and
    ''' kiDoBerechnungAuswertung follows at 410.
    ''' </summary>
    Public Const kiDoBerechnungPosition As Short = 400S
    Public Const kiDoTuerblattKonflikt As Short = 401I
    Public Const kiDoBerechnungAuswertung As Short = 410S

    '''<summary>
    '''Holzleisten
    '''</summary>
    Public Const kiHolzLeisten As Short = &H8S
    ''' <summary>
    ''' kiHolzLeisten (&amp;H8) and kiStdLeisten (&amp;H40) are separate bits and can be combined
    ''' (value &amp;H48 = 72).
    ''' </summary>
    Public Const kiStdLeisten As Short = &H40S

    ' Produktkalkulation
    Public Const kiMatArtRolladenSysteme As Short = 0
    ''' <summary>
    ''' kiMatArtRolladenSysteme (0) and kiMatArtStdSysteme (1) form a two-value switch.
    ''' kiDeckungsBreite is a single value of 50.
    ''' </summary>
    Public Const kiMatArtStdSysteme As Short = 1
    Public Const kiDeckungsBreite As Short = 50
    ''' <summary>
    ''' -1 lies outside every non-negative code range in the module, so it cannot be mistaken for a
    ''' valid ordinal.
    ''' </summary>
    Public Const kiDummy As Short = -1I
    Public Const kiErfassung As Short = 1I
    Public Const kiAuswertung As Short = 2I
    ''' <summary>
    ''' Pi is stored rounded to six decimals. It differs from Math.PI in the seventh decimal place
    ''' (3.1415930 against 3.1415927), so results computed with it and with Math.PI can differ
    ''' slightly.
    ''' </summary>
    Public Const kePI As Double = 3.141593
    Public Const kiSprFeldStufen As Short = 5
    ''' <summary>
    ''' &amp;H8A00 = 35328 is above Short.MaxValue (32767), so the constant is an Integer. Written
    ''' as &amp;H8A00S, the same bits would give the negative Short -30208.
    ''' </summary>
    Public Const kiProgrammabbruch As Integer = &H8A00I

    ' Sprossen-Gerüst
    Public Const kiFeld As Short = 1S
    ''' <summary>
    ''' kiFeld/kiGlas (1, 2) and kiZeile/kiSpalte (1, 2) reuse the same numbers, while
    ''' kiStandardglas to kiSonderglas (1 to 3) match kiGlasStandard to kiGlasSonder above.
    ''' </summary>
    Public Const kiGlas As Short = 2S
    Public Const kiStandardglas As Short = 1S
    Public Const kiSandwich As Short = 2S
    Public Const kiSonderglas As Short = 3S
    Public Const kiZeile As Short = 1S
    Public Const kiSpalte As Short = 2S

    ' Verwendung von Glasart, Tabellenart, Anstrichmode ..
    Public Const kiBasisGlasart As Short = 0
    ''' <summary>
    ''' Each "104" variant is one higher than its base (Standard 1 → 2, SandwichOhneTab 3 → 4,
    ''' SandwichMitTab 5 → 6, Produkt 7 → 8, Fuellung 10 → 11). kiFertigFuellung (9) has no such
    ''' partner.
    ''' </summary>
    Public Const kiStandard As Short = 1
    Public Const kiStandard104 As Short = 2
    Public Const kiSandwichOhneTab As Short = 3
    Public Const kiSandwichOhneTab104 As Short = 4
    Public Const kiSandwichMitTab As Short = 5
    Public Const kiSandwichMitTab104 As Short = 6
    Public Const kiProdukt As Short = 7
    Public Const kiProdukt104 As Short = 8
    Public Const kiFertigFuellung As Short = 9
    Public Const kiFuellung As Short = 10
    Public Const kiFuellung104 As Short = 11
    ' Kon103 Werte
    Public Const kiPufferlaenge103 As Short = 4992I

    ''' <summary>
    ''' The origins 1 to 3 are a small ordinal set and share values with many other groups.
    ''' </summary>
    Public Const kiDoServerfehler As Short = 1
    Public Const kiDoBenutzer As Short = 2
    Public Const kiDoWebAufruf As Short = 3

    ' Schreibmodus
    Public Const kiDoSchreibenPosition As Short = 300S
    ''' <summary>
    ''' The write modes 300 to 302 follow one another, in the 300 range just below the 400
    ''' Berechnung codes.
    ''' </summary>
    Public Const kiDoSchreibenForm As Short = 301S
    Public Const kiDoSchreibenTemp As Short = 302S


    ' Quellsystemnummer 
    Public Const kiDoLesenQsMit As Short = 2000S
    ''' <summary>
    ''' The Quellsystem codes from 2000 are grouped under kiDoLesenQsMit and those from 2500 under
    ''' kiDoLesenQsOhne, as with the Lp codes at 3000/3500.
    ''' </summary>
    Public Const kiDoLesenQsHauptprofil As Short = 2001S
    Public Const kiDoLesenQsStulp As Short = 2002S
    Public Const kiDoLesenQsAufdopplung As Short = 2011S
    Public Const kiDoLesenQsEinlFlg As Short = 2050S
    Public Const kiDoLesenQsEinlBld As Short = 2052S
    Public Const kiDoLesenQsFluegel As Short = 2060S
    Public Const kiDoLesenQsVbFluegel As Short = 2061S
    Public Const kiDoLesenQsAluSpr As Short = 2111S
    Public Const kiDoLesenQsMassivSpr As Short = 2112S
    Public Const kiDoLesenQsOhne As Short = 2500S
    Public Const kiDoLesenQsHPohne As Short = 2501S
    Public Const kiDoLesenQsBlendrahmen As Short = 2520S
    Public Const kiDoLesenQsElemVerb As Short = 2580S
    Public Const kiDoLesenQsPfosten As Short = 2590S
    Public Const kiDoLesenQsRiegel As Short = 2600S
    Public Const kiDoLesenQsAufgeklSpr As Short = 2610S

    Public Const kiDoLesenQsVorsatzSpr As Short = 2613S

    Public Const kiDoLesenQsVsRahmen As Short = 2622S

    ''' <summary>
    ''' The Eckverbindung codes are 4000 to 4004, the Grundmaterial-related codes 4100 to 4102, and
    ''' kiDoLesenEndProfil stands alone at 4500.
    ''' </summary>
    Public Const kiDoLesenEckVb As Short = 4000S
    Public Const kiDoLesenEckVbBld As Short = 4001S
    Public Const kiDoLesenEckVbFlg As Short = 4002S
    Public Const kiDoLesenEckVbFlgVerb As Short = 4003S
    Public Const kiDoLesenEckVbPfosten As Short = 4004S
    Public Const kiDoLesenGrundmaterial As Short = 4100S
    Public Const kiDoLesenSprossentypen As Short = 4101S
    Public Const kiDoLesenDetailzeile As Short = 4102S
    Public Const kiDoLesenEndProfil As Short = 4500S
    ''' <summary>
    ''' kiDoLesenPosition (8001) fills the gap between kiDoLesenGrunddaten (8000) and
    ''' kiDoLesenGlasart (8002).
    ''' </summary>
    Public Const kiDoLesenPosition As Short = 8001S
    ''' <summary>
    ''' kiDoCreateDatei (100) and kiDoOeffnenDatei (101) are the only file-handling Do codes in the
    ''' 100 range.
    ''' </summary>
    Public Const kiDoCreateDatei As Short = 100I
    Public Const kiDoOeffnenDatei As Short = 101

    ' Darstellungsart für Rolladen kasten
    Public Const kiKastenDarstellen As Short = &H1S
    ''' <summary>
    ''' These are separate bits, but only every second one is used (&amp;H1, &amp;H4, &amp;H10,
    ''' &amp;H40). &amp;H2, &amp;H8 and &amp;H20 stay unassigned in this group, and all four shown
    ''' together give &amp;H55 = 85.
    ''' </summary>
    Public Const kiPanzerDarstellen As Short = &H4S
    Public Const kiBedienungKastenDarstellen As Short = &H10S
    Public Const kiBedienungRahmenDarstellen As Short = &H40S

    ' Settings für Jalousie/Fliegengitter Darstellung
    Public Const kiSchraffurJFinErf As Short = &H1S
    ''' <summary>
    ''' Four separate bits for Schraffur and Bedienung, in Erfassung and Auswertung. All of them
    ''' together give &amp;HF = 15.
    ''' </summary>
    Public Const kiSchraffurJFinAusw As Short = &H2S
    Public Const kiBedienungJFinErf As Short = &H4S
    Public Const kiBedienungJFinAusw As Short = &H8S

    ' Aufruf-Mode von den Rollladen routinen
    Public Const kiUpdateBedienung As Short = &H1S
    ''' <summary>
    ''' kiUpdateBedienung and kiInitBedienung are separate bits and can be passed together (3).
    ''' </summary>
    Public Const kiInitBedienung As Short = &H2S

    ' Berechnungsdurchlauf-Nummer
    Public Const kiBerechnungsdurchlaufVon As Short = 40
    ''' <summary>
    ''' The run is inclusive, so For n = kiBerechnungsdurchlaufVon To kiBerechnungsdurchlaufBis
    ''' makes 55 - 40 + 1 = 16 passes.
    ''' </summary>
    Public Const kiBerechnungsdurchlaufBis As Short = 55

    ' Kastenzugaben
    Public Const kiPanzerOhneZugabe As Short = 1I
    ''' <summary>
    ''' Ordinals 1 to 4: Panzer without and with Zugabe, then Kasten without and with Zugabe.
    ''' </summary>
    Public Const kiPanzerMitZugabe As Short = 2I
    Public Const kiKastenOhneZugabe As Short = 3I
    Public Const kiKastenMitZugabe As Short = 4I

    ' Rolladen - Berechnung der Mindestbreite
    Public Const kiVentEingabe As Short = 1I
    Public Const kiVentBerechnung As Short = 2I

    ' Rolladen - Berechnung Bermodusanzahlen
    Public Const kiAnzBermodAllg As Short = 45

    ''' <summary>
    ''' kiAnzBermodAKP (211) is kiAnzBermod (205) plus 6.
    ''' </summary>
    Public Const kiAnzBermod As Short = 205
    Public Const kiAnzBermodAKP As Short = 211 ' Mit der AKP-Kette sind es 6 Dimensionen mehr

    ''' <summary>
    ''' This value equals kiAnzBermodAllg - 8 = 45 - 8 = 37.
    ''' </summary>
    Public Const kiAnzBermodRoll As Short = 37 ' kiAnzBermodAllg-8  weniger als "normale" Divisionen

    Public Const kiAnzBermodF As Short = 25  ' Bernmodus-Arraygroesse Flügel (0 bis 24)

    ''' <summary>
    ''' Starting at 45, 25 entries end at 45 + 25 - 1 = 69. This start is the value of
    ''' kiAnzBermodAllg.
    ''' </summary>
    Public Const kiAnzBermodJ As Short = 25  ' Bernmodus-Arraygroesse Jalousie (45 bis 69)
    ''' <summary>
    ''' Starting at 45, 45 entries end at 45 + 45 - 1 = 89, so this range covers the Jalousie range
    ''' 45 to 69 as well.
    ''' </summary>
    Public Const kiAnzBermodC As Short = 45  ' Änderungs-Status-Feld (45 bis 89)

    'Reorganisation der Loesungswege-Datei
    Public Const kiLoescheBereich As Short = 1

    ' Stat-Abfrage
    Public Const kiRolladenSystem As Short = 1
    ''' <summary>
    ''' These status query values overlap each other (kiRolladenSystem, kiMassbezugKasten and
    ''' kiKastenSystem are all 1), so a value has to be read together with the query it belongs to.
    ''' </summary>
    Public Const kiRolladenLeiste As Short = 2
    Public Const kiMassbezugKasten As Short = 1
    Public Const kiKastenSystem As Short = 1
    Public Const kiPanzerSystem As Short = 2
    Public Const kiKasten As Short = 4
    Public Const kiPanzer As Short = 5

    ' Koordinaten fuer ein Statusknopf
    Public Const kiStatKnopfX As Short = 430
    ''' <summary>
    ''' Fixed pixel values for a status button: its position (430, 432), its size (19 × 20) and a
    ''' spacing of 2.
    ''' </summary>
    Public Const kiStatKnopfY As Short = 432
    Public Const kiStatKnopfBreite As Short = 19
    Public Const kiStatKnopfHoehe As Short = 20
    Public Const kiStatKnopfAbstand As Short = 2

    ' Konstruktions-Statusabfrage KS_Filx=2 Sachstatus für Rolladen-Leisten
    Public Const ksKunstleisten As String = "0"
    ''' <summary>
    ''' The Sachstatus values are one-letter Strings "0" to "2" and are compared as text.
    ''' </summary>
    Public Const ksHolzleisten As String = "1"
    Public Const ksStdleisten As String = "2"

    ' Bediensystem Seite 
    Public Const kiBedienSeiteLinks As Short = 1
    ''' <summary>
    ''' The sides run 1 to 3 here. The coupled variants continue at 4 and 5, so
    ''' kiBedienSeiteBandBzwLinks (3) and kiBedienSeiteBandBzwRechts (4) have the same numbers as
    ''' kiBedienSeiteMittig and kiBedienSeiteLinksGekoppelt and cannot be told apart from them by
    ''' value.
    ''' </summary>
    Public Const kiBedienSeiteRechts As Short = 2
    Public Const kiBedienSeiteMittig As Short = 3

    ' widerspruechliche Bedienseite/Flügelform-Daten
    Public Const kiBedienSeiteLinksGekoppelt As Short = 4
    Public Const kiBedienSeiteRechtsGekoppelt As Short = 5
    Public Const kiBedienSeiteBandBzwLinks As Short = 3   ' nicht sep, da aus GrD
    Public Const kiBedienSeiteBandBzwRechts As Short = 4   ' nicht sep, da aus GrD
    ''' <summary>
    ''' The String forms "1" and "2" match the numbers of kiBedienSeiteLinks and
    ''' kiBedienSeiteRechts, but they compare only against text.
    ''' </summary>
    Public Const ksBedienSeiteLinks As String = "1"
    Public Const ksBedienSeiteRechts As String = "2"

    ' Grd-Feld maßbezug l/r
    Public Const kiAussenKanteFenster As Short = 1
    ''' <summary>
    ''' A two-value switch (1, 2) for the reference edge, left or right.
    ''' </summary>
    Public Const kiAussenKanteFuehrung As Short = 2

    ' Kasten / tandardbedsys Feld sprtypen 
    Public Const kiDurchgehend As Short = 1
    ''' <summary>
    ''' A two-value switch (1, 2), shared numerically with many other ordinal groups.
    ''' </summary>
    Public Const kiBeiWellenteilung As Short = 2

    ' Bedienseite - Trennung ob Führungsartikel ohne systemfremden Panzer oder nicht
    Public Const kiHatAusfuehrungBlende As Short = &H8S

    ' Satuts ob sowas im Bermodus ist oder nicht
    Public Const kiGesperrt As Short = &H80S


    ''' <summary>
    ''' 2 ^ n yields a Double in Visual Basic, and the compiler narrows the constant result to
    ''' Short. The four bits are 1, 2, 4 and 16, so &amp;H8 is not used among them. The neighbouring
    ''' constants kiHatAusfuehrungBlende (&amp;H8) and kiGesperrt (&amp;H80) have the values 8 and
    ''' 128.
    ''' </summary>
    Public Const kiMassbezugInnen As Short = 2 ^ 0
    Public Const kiKastenteilung As Short = 2 ^ 1
    Public Const kiPanzerteilung As Short = 2 ^ 2
    Public Const kiBermodusAktiv As Short = 2 ^ 4

    ''' <summary>
    ''' Fifteen change bits from 2^0 to 2^14 (16384). All of them Or-ed together give 32767 =
    ''' Short.MaxValue, so the Short has no room for a further positive bit; 2^15 = 32768 would
    ''' overflow it.
    ''' </summary>
    Public Const kiAendRolladensystem As Short = 2 ^ 0          'Rolladensystem selbst geändert
    Public Const kiAendKastensystem As Short = 2 ^ 1            'Kastensystem geändert
    Public Const kiAendKasten As Short = 2 ^ 2                  'Kastenartikel geändert
    Public Const kiAendPanzersystem As Short = 2 ^ 3            'Panzersystem geändert
    Public Const kiAendRolladenbereich As Short = 2 ^ 4         '1 = B, H wurde vom User geändert  '/ geht dann offen
    Public Const kiAendAnschlussOben As Short = 2 ^ 5           'Anschluss Oben geändert
    Public Const kiAendAnschlussUnten As Short = 2 ^ 6          'Anschluss Unten geändert
    Public Const kiAendMassbasis As Short = 2 ^ 7
    Public Const kiAendLichteRahmen As Short = 2 ^ 8            '1= B; H wurde vom User geändert / geht offen
    Public Const kiAendSonstiges As Short = 2 ^ 9
    Public Const kiAendBedienung As Short = 2 ^ 10
    Public Const kiAendEinstandKasten As Short = 2 ^ 11
    Public Const kiAendMontagemassL As Short = 2 ^ 12
    Public Const kiAendMontagemassR As Short = 2 ^ 13
    ''' <summary>
    ''' The highest change bit, 2^14 = 16384. A test such as (aend And kiAendBezugKasten) &lt;&gt; 0
    ''' singles it out from the other fourteen.
    ''' </summary>
    Public Const kiAendBezugKasten As Short = 2 ^ 14
    'Position als Typ
    'Pospro Segment-Skizze
    Public Const kiEndstab As Short = 1                 'Endstab
    ''' <summary>
    ''' Ordinals 1 to 4 for the segment sketch. kiZubehoerPanzer continues the sequence at 5.
    ''' </summary>
    Public Const kiLamelleFix As Short = 2                 'Lamelle Fix
    Public Const kiLamelleVar As Short = 3                 'Lamelle Variabel
    Public Const kiVerstaerkung As Short = 4                 'Verstärkung

    Public Const kiZubehoerPanzer As Short = 5               ' Pospro Segment: Rollladen Zubehör Panzer

    'Linie-Lage
    Public Const ksKastenPanzerProfil As Char = "1"c         'Kasten- oder Panzerprofil
    ''' <summary>
    ''' Char codes "1"c to "5"c for the line position; they compare against a Char, not against the
    ''' numbers 1 to 5.
    ''' </summary>
    Public Const ksVerstaerkung As Char = "2"c               ' Verstärkung
    Public Const ksZubehoer As Char = "3"c                   'Zubehoer
    Public Const ksRollBauGrpStd As Char = "4"c
    Public Const ksRollProfilStd As Char = "5"c

    ' Konstruktionsstati
    ' Kunststoff
    Public Const kiStaAufpreisModell As Short = 5016 ' "Es liegt ein Aufpreismodell vor"
    ''' <summary>
    ''' The Kunststoff status codes start at 5016 and jump from there to 5027 to 5041, 5044 to 5050
    ''' and 5058 to 5074. Both 5028 and 5044 carry the same text comment but are separate codes.
    ''' </summary>
    Public Const kiStaEckvbWschiene As Short = 5027 ' "EV-Winkelschienenvariante nicht zulässig"
    Public Const kiStaEckvbGehrungBld As Short = 5028 ' "EV G+F"
    Public Const kiStaEckverbindungBldfalsch As Short = 5029 ' "EV Blendrahmen-Profilkombination falsch"
    Public Const kiStaAussenprofil As Short = 5030 ' "EV Vorsatzreihenfolge korrekt"
    Public Const kiStaEckverbindungBld As Short = 5031 ' "EV Blendrahmenprofil-Kombination falsch"
    Public Const kiStaEckverbindungFlg As Short = 5032 ' "EV Flügelprofil-Kombination falsch"
    Public Const kiStaAnzahlSegmenteBld As Short = 5033 ' "EV Segment"
    Public Const kiStaAnzahlSegmenteFlg As Short = 5034 ' "EV Segment"
    Public Const kiStaAnschlussGehrungAufd As Short = 5035 ' "Anschluss an Gehrung zulässig"
    Public Const kiStaLichtzugabe As Short = 5036 ' "Lichtzugabe bei B/H"
    Public Const kiStaMontagemass As Short = 5037 ' "Montagemass bei B/H"
    Public Const kiStaFalzwechsel As Short = 5038 ' "Falzwechsel"
    Public Const kiStaBldEckVbAeIr As Short = 5039 ' "Bld-EV Anschlag einrichten"
    Public Const kiStaFlgsystemFehlt As Short = 5040 ' "Flügelsystem wurde gelöscht"
    Public Const kiStaFlgInnenInkorrekt As Short = 5041 ' "Innenseite inkorrekt"

    Public Const kiStaEckvbGehrungFlg As Short = 5044 ' "EV G+F"
    Public Const kiStaBeschlagFehlt As Short = 5045 ' "Beschlagssystem oder Art wurde geändert"
    Public Const kiStaBeschlagFlgsystem As Short = 5046 ' "Passendes Beschlagssystem nicht wählbar"
    Public Const kiStaAnschlussGehrungBldEinl As Short = 5048 ' "Anschluss an Gehrung zulässig"
    Public Const kiStaFlgEckVbAeIr As Short = 5049 ' "Flg-EV Anschlag einrichten"
    Public Const kiStaBeschlagsfalzmass As Short = 5050 ' "Passedes Flügelsystem oder Beschlagsart nicht wählbar"
    Public Const kiStaFeldformPruefen As Short = 5058 ' Feldform geändert
    Public Const kiStaAnschlussGehrungEinl As Short = 5059 ' Anschluss an Gehrung zulässig
    Public Const kiStaRolladenSystemdaten As Short = 5060 ' Meldung Systemdaten Rolladen beibehalten
    Public Const kiStaFuehrungsschieneFehlt As Short = 5061 ' Rollladenschiene nur RAHMEN nicht daran

    ''' <summary>
    ''' The left/right status pairs run 5062 to 5069, with the left code even and the right code one
    ''' higher, and kiStaUeberlappungFuehrung follows at 5070.
    ''' </summary>
    Public Const kiStaLichteRahmenLinks As Short = 5062 ' Breitenänderung links zu klein
    Public Const kiStaLichteRahmenRechts As Short = 5063 ' Breitenänderung rechts zu klein
    Public Const kiStaSichtbareFuehrungLinks As Short = 5064 ' Breitenänderung links zu klein
    Public Const kiStaSichtbareFuehrungRechts As Short = 5065 ' Breitenänderung rechts zu klein
    Public Const kiStaNippelmassLinks As Short = 5066 ' Overlap ändern
    Public Const kiStaNippelmassRechts As Short = 5067 ' Overlap ändern
    Public Const kiStaFuehrungAussenLinks As Short = 5068 ' Breitenänderung links zu klein
    Public Const kiStaFuehrungAussenRechts As Short = 5069 ' Breitenänderung rechts zu klein
    Public Const kiStaUeberlappungFuehrung As Short = 5070 ' Overlap ändern
    Public Const kiStaKeinKasten As Short = 5071
    Public Const kiStaKeinPanzersystem As Short = 5072
    Public Const kiStaKeineBedienung As Short = 5073
    Public Const kiStaDickeUngleich As Short = 5074

    ' Verglasung
    Public Const kiStaKeineVerglasung As Short = 5080 ' "Es ist keine Verglasung vorgesehen"

    ' Zulassung
    Public Const kiStaZulRollsys As Short = 5100 ' "Rolladensystem nicht für Rolladen zulässig"
    ''' <summary>
    ''' The Zulassung status codes run 5100 to 5111 without a gap.
    ''' </summary>
    Public Const kiStaZulKoppsys As Short = 5101 ' "Kopppelsystem nicht zulässig"
    Public Const kiStaZulFlgsys As Short = 5102 ' "Flügel-Blendrahmen-Kombination nicht für diese..."
    Public Const kiStaZulBeschlag As Short = 5103 ' "Beschlag nicht für Flügelsystem zulässig"
    Public Const kiStaZulSprVar As Short = 5104 ' "Sprosse nicht für Flügelbaugruppe zulässig"
    Public Const kiStaZulDichtsys As Short = 5105 ' "Dichtungssystem nicht zulässig"
    Public Const kiStaZulVerglVar As Short = 5106 ' "Verglasungsvariante nicht zulässig"
    Public Const kiStaZulBauArtPf As Short = 5107 ' "Verstärkung des Pfostens"
    Public Const kiStaZulBeschlagAnBld As Short = 5108
    Public Const kiStaNichtLieferbar As Short = 5109
    Public Const kiStaKeinePreistabelle As Short = 5110
    Public Const kiStaGedrehtNichtLieferbar As Short = 5111

    ' Wechselteile
    Public Const kiStaWechselteilError As Short = 5120


    ' Jalousie-Fliegengitter Meldungen

    'Min-Max
    Public Const kiStaMinBreiteSysAusfJ As Short = 5200
    ''' <summary>
    ''' The Jalousie limits run 5200 to 5207 in the order MinBreite, MinHoehe, MaxBreite, MaxHoehe,
    ''' MaxQm for the system, then MaxBreite, MaxHoehe, MaxQm for the Bedienart.
    ''' </summary>
    Public Const kiStaMinHoeheSysAusfJ As Short = 5201
    Public Const kiStaMaxBreiteSysAusfJ As Short = 5202
    Public Const kiStaMaxHoeheSysAusfJ As Short = 5203
    Public Const kiStaMaxQmSysAusfJ As Short = 5204
    Public Const kiStaMaxBreiteBedArtJ As Short = 5205
    Public Const kiStaMaxHoeheBedArtJ As Short = 5206
    Public Const kiStaMaxQmBedArtJ As Short = 5207

    ''' <summary>
    ''' Each Fliegengitter code equals its Jalousie counterpart plus 10, e.g. kiStaMaxQmBedArtF =
    ''' 5207 + 10 = 5217.
    ''' </summary>
    Public Const kiStaMinBreiteSysAusfF As Short = 5210
    Public Const kiStaMinHoeheSysAusfF As Short = 5211
    Public Const kiStaMaxBreiteSysAusfF As Short = 5212
    Public Const kiStaMaxHoeheSysAusfF As Short = 5213
    Public Const kiStaMaxQmSysAusfF As Short = 5214
    Public Const kiStaMaxBreiteBedArtF As Short = 5215
    Public Const kiStaMaxHoeheBedArtF As Short = 5216
    Public Const kiStaMaxQmBedArtF As Short = 5217

    ' Hinweis
    Public Const kiStaSprossenInGlas As Short = 8014 ' "Sprossen sind nicht erlaubt"
    ''' <summary>
    ''' The Hinweis status codes use the 8000 range, next to the 5000 range of the other status
    ''' codes. 8015 lies between kiStaSprossenInGlas (8014) and kiStaSonderErlaubnisErteilt (8016)
    ''' and is not declared.
    ''' </summary>
    Public Const kiStaSonderErlaubnisErteilt As Short = 8016 ' "Sonderglieferung genehmigt"
    Public Const kiStaGlasProduktNotValid As Short = 8017 ' "Glas ist ungültig"
    Public Const kiStaZulAufdSys As Short = 8021
    Public Const kiStaProfilInnenBeschlagAussen As Short = 8023 ' "PB-Innen zeigt nach außen"
    Public Const kiStaProfilAussenBeschlagInnen As Short = 8024 ' "PB-Außen zeigt nach innen"
    Public Const kiStaKunstBeschlagEinstandFlg As Short = 8028

    ''' <summary>
    ''' The left/right Pfostenkopplung pair follows the same pattern: 8035 for left and 8036 for
    ''' right.
    ''' </summary>
    Public Const kiStaLinkeFuehrungPfKopp As Short = 8035
    Public Const kiStaRechteFuehrungPfKopp As Short = 8036

    Public Const kiStaVerstVar As Short = 8050 ' "Verstärkungsvariante geändert"
    Public Const kiStaProfilDicke As Short = 8051 ' "Profildicke geändert"
    Public Const kiStaFlgBearbeitenFF As Short = 8052
    Public Const kiStaBldEinlPruefen As Short = 8060 ' "Bld-Einleger überprüfen"
    Public Const kiSta2PktBockpfosten As Short = 8063 ' "2er Pfosten als Bockpfosten"
    Public Const kiStaFertigbreitePruefen As Short = 8065 ' "Fertigbreite prüfen!"
    Public Const kiStaPfostensystemMitBgrp As Short = 8068 ' "Falsches Pfostensystem"

    ' Holz
    Public Const kiStaVentAluteil As Short = 8079 ' "Verstärkung nachmessen"

    'Aufdopplungs- und Einlegerzeugung
    Public Const kiStaGehrungAufdBGrp As Short = 8090 ' Gehrung der Aufdopplung
    Public Const kiStaGehrungEinlBGrp As Short = 8091 ' Gehrung des Einlegers

    ' Bögen
    Public Const kiStaGrzBreiteSegmentBld As Short = 8095
    ''' <summary>
    ''' The three Segment limits run 8095 to 8097 for Bld, Flg and Spr.
    ''' </summary>
    Public Const kiStaGrzBreiteSegmentFlg As Short = 8096
    Public Const kiStaGrzBreiteSegmentSpr As Short = 8097

    Public Const kiStaAnschlussEinlHZnichtErlaubt As Short = 8111 ' "Eloxierter H-Holzeinleger wird nicht angeschlagen!"
    Public Const kiStaAnschlussEinlHolzoptikUngueltig As Short = 8112 ' "Der Holzeinleger ist nicht mit Holzoptik beschichtet!"

    ' Statische Vorentwurfsberechnung
    Public Const kiStaVarProfBreiteKleinerNull As Short = 8140
    Public Const kiStaSprDickeGroesserGll As Short = 8141 ' Sprossendicke zu gross für die Glasleiste

    ' Statikinformation bei Komplettsystemkonstruktion
    Public Const kiStaStatikVstFlgGrDiagramm As Short = 8240
    ''' <summary>
    ''' The Statik codes run 8240 to 8244 without a gap.
    ''' </summary>
    Public Const kiStaStatikVstIx As Short = 8241
    Public Const kiStaStatikVstIy As Short = 8242
    Public Const kiStaPfBreitenU As Short = 8243
    Public Const kiStaStatikAufbauNr As Short = 8244

    ' Konstruktionsfehler
    Public Const kiStaEinzeltypZwingend As Short = 8318

    ' Init-Modus
    Public Const kiInitAlles As Short = &H1S    ' Initialisieren mit Berechnung (für alle Koord. neu)
    ''' <summary>
    ''' Two separate bits, so they can be combined (3).
    ''' </summary>
    Public Const kiInitOhneAnschluss As Short = &H2S    ' Initialisieren, ohne Einzig-Anschlussberechnung

    ''' <summary>
    ''' 22 * 1 = 22 and 22 * 4 = 88. Both products are computed at compile time.
    ''' </summary>
    Public Const kiKunstProfilteil As Short = 22 * 1 'Kunst-Profilteil in GrD-Tabelle (Fell-1)
    Public Const kiKunstProfilteilGesamt As Short = 22 * 4 '6.3.96 ** zum erstellen des Gesamtplans

    ' Farbkennzeichen für Tabellen Varianten
    Public Const kiFarbKzFarbneutral As Short = 0
    ''' <summary>
    ''' The colour marks run 0 to 7. kiFarbKzEndstab below is an alias of kiFarbKzSchienen (4), not
    ''' a new number.
    ''' </summary>
    Public Const kiFarbKz2farbig As Short = 1
    Public Const kiFarbKz1farbig As Short = 2
    Public Const kiFarbKzDichtung As Short = 3
    Public Const kiFarbKzSchienen As Short = 4
    Public Const kiFarbKzSonderteile As Short = 5
    Public Const kiFarbKzGlasleiste As Short = 6
    Public Const kiFarbKzSteg As Short = 7
    ''' <summary>
    ''' Same value (4) as kiFarbKzSchienen, so a test for one of them also matches the other.
    ''' </summary>
    Public Const kiFarbKzEndstab As Short = kiFarbKzSchienen
    ''' <summary>
    ''' The three delivery forms run 0 to 2. kiLieferformLose is 0, so a zero-initialised field
    ''' reads as "lose".
    ''' </summary>
    Public Const kiLieferformLose As Short = 0S
    Public Const kiLieferformEingezogen As Short = 1S
    Public Const kiLieferformAnextrudiert As Short = 2S

    ' Feldtiefen-Vorgabe
    Public Const kiStdkAussen As Short = 0S
    ''' <summary>
    ''' Ordinals 0 to 2. They differ from the Ausfuehrung codes below, which start at 1
    ''' (kiAusfAussen = 1 against kiStdkAussen = 0).
    ''' </summary>
    Public Const kiStdkInnen As Short = 1S
    Public Const kiStdkFalz As Short = 2S

    ' Ausfuehrung der Standardkonstruktion
    Public Const kiAusfAussen As Short = 1S
    Public Const kiAusfInnen As Short = 2S
    Public Const kiAusfFalz As Short = 3S
    Public Const kiAusfAussenSeite As Short = 4S
    Public Const kiAusfInnenSeite As Short = 5S

    ' Position-Zulässigkeiten
    Public Const kyZulWasH As Short = &H1S
    ''' <summary>
    ''' Although written in hex, these are consecutive ordinals 1 to 12 (&amp;HC), not bits. &amp;H3
    ''' combines &amp;H1 and &amp;H2, so they have to be compared with =.
    ''' </summary>
    Public Const kyZulWasHZ As Short = &H2S
    Public Const kyZulWasG As Short = &H3S
    Public Const kyZulWasD As Short = &H4S
    Public Const kyZulWasV As Short = &H5S
    Public Const kyZulWasZ As Short = &H6S
    Public Const kyZulWasBeschlag As Short = &H7S
    Public Const kyZulWasSprVar As Short = &H8S
    Public Const kyZulWasFlgSys As Short = &H9S
    Public Const kyZulWasKoppSys As Short = &HAS
    Public Const kyZulWasRollSys As Short = &HBS
    Public Const kyZulWasStulpVar As Short = &HCS

    ' Systemzulässigkeit
    Public Const kyZulInBldSystem As Byte = &H1S
    ''' <summary>
    ''' Byte ordinals 1 to 6. They are also sequential rather than bits, despite the hex notation.
    ''' </summary>
    Public Const kyZulInFlgSystem As Byte = &H2S
    Public Const kyZulInKoppSystem As Byte = &H3S
    Public Const kyZulInSprVariante As Byte = &H4S
    Public Const kyZulInDichtSystem As Byte = &H5S
    Public Const kyZulInVerglVariante As Byte = &H6S

    ' Lage der Hauptprofile zueinander
    Public Const kyLageSenkrecht As Short = 1S
    ''' <summary>
    ''' Lage values 1 to 3. The kySys* values that follow (0, 1, 5, 6) are a separate set that
    ''' starts at 0.
    ''' </summary>
    Public Const kyLageWaagrecht As Short = 2S
    Public Const kyLageBeliebig As Short = 3S
    Public Const kySysBlendrahmen As Short = 0
    Public Const kySysAufdopplung As Short = 1
    Public Const kySysLagePf As Short = 5
    Public Const kySysLageRi As Short = 6

    ' Zulässigkeit der Flügelsystem-Typen 
    Public Const kySysFluegel As Short = 0S
    ''' <summary>
    ''' Ordinals 0 to 2 for the Flügelsystem types. kySysFluegel is 0, the value of an unset field.
    ''' </summary>
    Public Const kySysEinleger As Short = 1S
    Public Const kySysBldEinleger As Short = 2S

    ' subsubsection KONSTRUKTION 50 - Umwandlung
    ' kyFlgVerweise 
    Public Const kyVerwLinks As Byte = &H1S
    ''' <summary>
    ''' Seven Byte bits from &amp;H1 to &amp;H40. Left, top, right and bottom together give &amp;HF
    ''' = 15, and all seven together give &amp;H7F = 127.
    ''' </summary>
    Public Const kyVerwOben As Byte = &H2S
    Public Const kyVerwRechts As Byte = &H4S
    Public Const kyVerwUnten As Byte = &H8S
    Public Const kyVerwBasis As Byte = &H10S
    Public Const kyVerwSenkrecht As Byte = &H20S
    Public Const kyVerwWaagrecht As Byte = &H40S

    '   kySprossenTypVerweise 
    Public Const kyVerwSprTyp1 As Byte = &H1S
    ''' <summary>
    ''' Six Byte bits from &amp;H1 to &amp;H20 for Sprossentyp 1 to 6, so typ n is the bit 2 ^ (n -
    ''' 1) (typ 4 = &amp;H8).
    ''' </summary>
    Public Const kyVerwSprTyp2 As Byte = &H2S
    Public Const kyVerwSprTyp3 As Byte = &H4S
    Public Const kyVerwSprTyp4 As Byte = &H8S
    Public Const kyVerwSprTyp5 As Byte = &H10S
    Public Const kyVerwSprTyp6 As Byte = &H20S

    '   kySprossenKlebeVerweise 
    Public Const kyVerwSprRahmen As Byte = &H1S ' --> wird in Grunddaten verwaltet
    Public Const kyVerwSprSteg As Byte = &H2S ' --> wird in Grunddaten verwaltet

    ''' <summary>
    ''' &amp;H10 is the same bit as kyVerwBasis and kyVerwSprTyp5, so it only has its own meaning
    ''' within the field it is stored in.
    ''' </summary>
    Public Const kyVerwStulp As Byte = &H10S

    ''' <summary>
    ''' Four Byte bits for the system kinds. All of them together give &amp;HF = 15.
    ''' </summary>
    Public Const kyVerwBldSys As Byte = &H1S ' --> Blendrahmensystem
    Public Const kyVerwFlgSys As Byte = &H2S ' --> Flügelsystem
    Public Const kyVerwVbFlgSys As Byte = &H4S ' --> Verbundflügelsystem
    Public Const kyVerwFibSys As Byte = &H8S ' --> Flügel-in-Blendrahmensystem

    ''' <summary>
    ''' Byte ordinals 1 to 12 without gaps, unlike the bit constants above. kyVerwAufd (1) has the
    ''' same number as kyVerwBldSys and kyVerwLinks.
    ''' </summary>
    Public Const kyVerwAufd As Byte = 1
    Public Const kyVerwBld As Byte = 2
    Public Const kyVerwBldEinl As Byte = 3
    Public Const kyVerwFibEinl As Byte = 4
    Public Const kyVerwFlg1 As Byte = 5
    Public Const kyVerwFlg2 As Byte = 6
    Public Const kyVerwFlgEinl As Byte = 7
    Public Const kyVerwKopp As Byte = 8
    Public Const kyVerwPfRie As Byte = 9
    Public Const kyVerwSpr As Byte = 10
    Public Const kyVerwSonst As Byte = 11
    Public Const kyVerwZusatz As Byte = 12


    ' subsubsection KONSTRUKTION 50 - Formel
    Public Const kyFormel_LM As Byte = 1
    ''' <summary>
    ''' The formula codes run 1 to 10 as Byte. kyFormel_LMplusIBhalbe continues at 11, and the
    ''' Rollladen offset formulas sit apart at 20 and 30.
    ''' </summary>
    Public Const kyFormel_LMplusGF As Byte = 2
    Public Const kyFormel_LMplusFF As Byte = 3
    Public Const kyFormel_LMplusEP As Byte = 4
    Public Const kyFormel_LMplusEPhalbe As Byte = 5
    Public Const kyFormel_LMplusGP As Byte = 6
    Public Const kyFormel_AM As Byte = 7
    Public Const kyFormel_VS As Byte = 8
    Public Const kyFormel_VG As Byte = 9
    Public Const kyFormel_BL As Byte = 10
    ''' <summary>
    ''' Declared As Short, while codes 1 to 10 are Byte. The value 11 fits both types.
    ''' </summary>
    Public Const kyFormel_LMplusIBhalbe As Short = 11


    ' Rollladen_Offsetsystem_Formel
    Public Const kyFormel_OffsetRollLR As Byte = 20
    Public Const kyFormel_OffsetRollO As Byte = 30

    ' bsubsubsection KONSTRUKTION 50 - Zulassung
    ' Verstärkungskategorie
    Public Const kiVerstKatUngueltig As Short = 0
    ''' <summary>
    ''' The categories are ordered from Ohne (1) to SuperPlus (5), so kat &gt;= kiVerstKatMittel
    ''' selects Mittel, Hoch and SuperPlus. 0 marks an invalid category and is also the value of an
    ''' unset field.
    ''' </summary>
    Public Const kiVerstKatOhne As Short = 1
    Public Const kiVerstKatNiedrig As Short = 2
    Public Const kiVerstKatMittel As Short = 3
    Public Const kiVerstKatHoch As Short = 4
    Public Const kiVerstKatSuperPlus As Short = 5


    ' bsubsubsection_KONSTRUKTION_50 - Auswertung
    ' Auswertung-Grundmaterial Schlüssel
    Public Const kiGrdMatGrundstoffe As Short = 0
    Public Const kiGrdMatVerglasung As Short = 1

    ' Auswertung-Grundmaterial Mengeneinheit
    Public Const kiEinhGrdMatLfm As Short = 0
    ''' <summary>
    ''' The units run 0 to 7, with kiEinhGrdMatLfm at 0.
    ''' </summary>
    Public Const kiEinhGrdMatQm As Short = 1
    Public Const kiEinhGrdMatCbm As Short = 2
    Public Const kiEinhGrdMatAnzFeld As Short = 3
    Public Const kiEinhGrdMatAnzFib As Short = 4
    Public Const kiEinhGrdMatAnzGlas As Short = 5
    Public Const kiEinhGrdMatAnzGlasFib As Short = 6
    Public Const kiEinhGrdMatStck As Short = 7

    ' Auswertung-Grundmaterial Umriss
    Public Const kiUmrissAlle As Short = &H1FS
    ''' <summary>
    ''' Five outline bits from &amp;H1 to &amp;H10. kiUmrissAlle (&amp;H1F = 31) above is exactly
    ''' all five Or-ed together.
    ''' </summary>
    Public Const kiUmrissRechteck As Short = &H1S
    Public Const kiUmrissSchraeg As Short = &H2S
    Public Const kiUmrissRund As Short = &H4S
    Public Const kiUmrissSchraegRund As Short = &H8S
    Public Const kiUmrissSonst As Short = &H10S

    ' Auswertung-Grundmaterial Menge
    Public Const kiMengeGrdMatLfm As Short = 0
    ''' <summary>
    ''' The Menge numbering (0 to 7) differs from the Einheit numbering above: kiEinhGrdMatAnzGlas
    ''' is 5, but kiMengeGrdMatAnzGlas is 4.
    ''' </summary>
    Public Const kiMengeGrdMatQmFenster As Short = 1
    Public Const kiMengeGrdMatCbm As Short = 2
    Public Const kiMengeGrdMatAnzFeld As Short = 3
    Public Const kiMengeGrdMatAnzGlas As Short = 4
    Public Const kiMengeGrdMatLfmGlas As Short = 5
    Public Const kiMengeGrdMatQm As Short = 6
    Public Const kiMengeGrdMatAnzGlasFib As Short = 7


    ' Auswertung-Sprossen Schlüssel
    Public Const kiArtSprAlle As Short = 0
    ''' <summary>
    ''' The Sprossen kinds run 0 to 4 and then jump to 8 for kiArtSprBogen. kiArtSprAlle (0) stands
    ''' for all kinds.
    ''' </summary>
    Public Const kiArtSprGerade As Short = 1
    Public Const kiArtSprSchraeg As Short = 2
    Public Const kiArtSprRund As Short = 3
    Public Const kiArtSprY As Short = 4
    Public Const kiArtSprBogen As Short = 8

    ' Auswertung-Sprossen Menge 
    Public Const kiMengeSprLfm As Short = 0
    ''' <summary>
    ''' Ordinals 0 to 6 for the Sprossen quantities.
    ''' </summary>
    Public Const kiMengeSprStck As Short = 1
    Public Const kiMengeSprVbG As Short = 2
    Public Const kiMengeSprVbS As Short = 3
    Public Const kiMengeSprVbR As Short = 4
    Public Const kiMengeSprVbU As Short = 5
    Public Const kiMengeSprZus As Short = 6

    ' subsubsection KONSTRUKTION 50 - Holz (Breitenmengen)
    ' Auswertung-Holzart
    Public Const kiHolzArtFenster As Short = 0
    ''' <summary>
    ''' The wood kinds run 0 to 27 without gaps. The four-sided groups use the same order O, U, L,
    ''' R: Bld 1 to 4, Flg 8 to 11 and Aufd 24 to 27.
    ''' </summary>
    Public Const kiHolzArtBldO As Short = 1
    Public Const kiHolzArtBldU As Short = 2
    Public Const kiHolzArtBldL As Short = 3
    Public Const kiHolzArtBldR As Short = 4
    Public Const kiHolzArtPfosten As Short = 5
    Public Const kiHolzArtRiegel As Short = 6
    Public Const kiHolzArtAufd As Short = 7
    Public Const kiHolzArtFlgO As Short = 8
    Public Const kiHolzArtFlgU As Short = 9
    Public Const kiHolzArtFlgL As Short = 10
    Public Const kiHolzArtFlgR As Short = 11
    Public Const kiHolzArtGll As Short = 12
    Public Const kiHolzArtGllU As Short = 13
    Public Const kiHolzArtSpr As Short = 14
    Public Const kiHolzArtSprFib As Short = 15
    Public Const kiHolzArtRollFuehr As Short = 16
    Public Const kiHolzArtFuell As Short = 17
    Public Const kiHolzArtSonst As Short = 18
    Public Const kiHolzArtZusBld As Short = 19
    Public Const kiHolzArtZusFlg As Short = 20
    Public Const kiHolzArtZusSonst As Short = 21
    Public Const kiHolzArtKoppW As Short = 22
    Public Const kiHolzArtKoppS As Short = 23
    Public Const kiHolzArtAufdO As Short = 24
    Public Const kiHolzArtAufdU As Short = 25
    Public Const kiHolzArtAufdL As Short = 26
    Public Const kiHolzArtAufdR As Short = 27

    ' Auswertung-Menge 
    Public Const kiMengeHolzArtGesamt As Short = 0
    ''' <summary>
    ''' Ordinals 0 to 17. The five Sprossen quantities are consecutive, so Spr n =
    ''' kiMengeHolzArtSpr1 + n - 1 (Spr5 = 13).
    ''' </summary>
    Public Const kiMengeHolzArtBld As Short = 1
    Public Const kiMengeHolzArtAufd As Short = 2
    Public Const kiMengeHolzArtPfoRie As Short = 3
    Public Const kiMengeHolzArtBldEinl As Short = 4
    Public Const kiMengeHolzArtKopp As Short = 5
    Public Const kiMengeHolzArtFlg As Short = 6
    Public Const kiMengeHolzArtFlgEinl As Short = 7
    Public Const kiMengeHolzArtFibEinl As Short = 8
    Public Const kiMengeHolzArtSpr1 As Short = 9
    Public Const kiMengeHolzArtSpr2 As Short = 10
    Public Const kiMengeHolzArtSpr3 As Short = 11
    Public Const kiMengeHolzArtSpr4 As Short = 12
    Public Const kiMengeHolzArtSpr5 As Short = 13
    Public Const kiMengeHolzArtGlLFuellL As Short = 14
    Public Const kiMengeHolzArtZusBld As Short = 15
    Public Const kiMengeHolzArtZusFlg As Short = 16
    Public Const kiMengeHolzArtZusSpr As Short = 17

    ' Auswertung-Anstrich Fensterart
    Public Const kiAnstrFenster As Short = 1
    ''' <summary>
    ''' The Anstrich kinds start at 1 and run to 5, unlike most Auswertung groups, which start at 0.
    ''' </summary>
    Public Const kiAnstrBld As Short = 2
    Public Const kiAnstrFlg As Short = 3
    Public Const kiAnstrSpr As Short = 4
    Public Const kiAnstrVbFlg As Short = 5

    ' Auswertung-Anstrich Detail
    Public Const kiDetailInnen As Short = 0
    ''' <summary>
    ''' kiDetailInnenAussen (2) is its own ordinal and not the Or of kiDetailInnen (0) and
    ''' kiDetailAussen (1).
    ''' </summary>
    Public Const kiDetailAussen As Short = 1
    Public Const kiDetailInnenAussen As Short = 2

    ' Auswertung-Anstrich Einheit
    Public Const kiEinheitAnstrLfm As Short = 0
    Public Const kiEinheitAnstrQm As Short = 1
    Public Const kiEinheitAnstrQmFenster As Short = 2

    ' Auswertung-Anstrich Menge
    Public Const kiMengeAnstrLfm As Short = 0
    ''' <summary>
    ''' The Anstrich quantities run 0 to 10, and the Leisten quantities of the same kind continue
    ''' apart at 46 to 49.
    ''' </summary>
    Public Const kiMengeAnstrQm As Short = 1
    Public Const kiMengeAnstrOberfl As Short = 2
    Public Const kiMengeAnstrOberflAussen As Short = 3
    Public Const kiMengeAnstrOberflInnen As Short = 4
    Public Const kiMengeAnstrFarbeAussen As Short = 5
    Public Const kiMengeAnstrFarbeInnen As Short = 6
    Public Const kiMengeAnstrAnzAufbau As Short = 7
    Public Const kiMengeAnstrAnzTauchen As Short = 8
    Public Const kiMengeAnstrAnzGrund As Short = 9
    Public Const kiMengeAnstrAnzDeck As Short = 10

    ' Auswertung-Anstrich Menge
    Public Const kiMengeAnstrLfmGlLFuellL As Short = 46
    Public Const kiMengeAnstrLfmZusBld As Short = 47
    Public Const kiMengeAnstrLfmZusFlg As Short = 48
    Public Const kiMengeAnstrLfmZusSpr As Short = 49

    ' Auswertung-Faltblatt PPS Anstrich Menge *************** 28.11.91 **********
    Public Const kiMengePalLfmAussen As Short = 0
    ''' <summary>
    ''' The PPS quantities run 0 to 8, and the Leisten quantities continue directly at 9 to 12.
    ''' </summary>
    Public Const kiMengePalLfmInnen As Short = 1
    Public Const kiMengePalQmAussen As Short = 2
    Public Const kiMengePalQmInnen As Short = 3
    Public Const kiMengePalOberfl As Short = 4
    Public Const kiMengePalOberflAussen As Short = 5
    Public Const kiMengePalOberflInnen As Short = 6
    Public Const kiMengePalFarbeAussen As Short = 7
    Public Const kiMengePalFarbeInnen As Short = 8

    '22.04.99
    Public Const kiMengePalLfmGlLFuellL As Short = 9
    Public Const kiMengePalLfmZusBld As Short = 10
    Public Const kiMengePalLfmZusFlg As Short = 11
    Public Const kiMengePalLfmZusSpr As Short = 12

    ' Schlüssel Jalousie/Fliegengitter bzw. Kennzeichen Zulässigkeitstabelle
    Public Const kiDatenJF As Short = 1
    Public Const kiListeJF As Short = 2
    ''' <summary>
    ''' This is built from constants declared on the following lines; 1 Or 2 Or 4 Or 8 = 15.
    ''' </summary>
    Public Const kiZulAllesJF As Short = kiZulMassEingabeJF Or kiZulFlgABldOJF Or kiZulFlgIBldMJF Or _
        kiZulGlasJF
    ''' <summary>
    ''' Four separate bits (1, 2, 4, 8) whose full combination is kiZulAllesJF.
    ''' </summary>
    Public Const kiZulMassEingabeJF As Short = 1
    Public Const kiZulFlgABldOJF As Short = 2
    Public Const kiZulFlgIBldMJF As Short = 4
    Public Const kiZulGlasJF As Short = 8
    ''' <summary>
    ''' The Jalousie positions run 0 to 3, and the Fliegengitter positions that follow run 0 to 2.
    ''' kiMassEingabeJ (3) and kiMassEingabeF (2) therefore differ.
    ''' </summary>
    Public Const kiGlasLichtJ As Short = 0
    Public Const kiFlgAussenJ As Short = 1
    Public Const kiFlgInnenJ As Short = 2
    Public Const kiMassEingabeJ As Short = 3
    Public Const kiBldOhneStulpF As Short = 0
    Public Const kiBldMitStulpF As Short = 1
    Public Const kiMassEingabeF As Short = 2
    Public Const kiDefaultAlle As Short = 0
    Public Const kiDefaultAlleOhneFib As Short = 1
    Public Const kiDefaultNurFib As Short = 2
    ''' <summary>
    ''' Three separate bits, so a position can record Rolladen, Jalousie and Fliegengitter together
    ''' (value 7).
    ''' </summary>
    Public Const kiRolladenVorhanden As Short = &H1S
    Public Const kiJalousieVorhanden As Short = &H2S
    Public Const kiFliegengitterVorhanden As Short = &H4S
    ''' <summary>
    ''' The sketch positions run 0 to 3. kiBedienSkizzeOben is 0, the value of an unset field.
    ''' </summary>
    Public Const kiBedienSkizzeOben As Short = 0
    Public Const kiBedienSkizzeMittig As Short = 1
    Public Const kiBedienSkizzeUnten As Short = 2
    Public Const kiBedienSkizzeObenInnen As Short = 3
    Public Const kiSchraffurGanz As Short = 1
    Public Const kiSchraffurLinie As Short = 2
    Public Const kiSchraffurStrichlinie As Short = 3
    Public Const kiSchraffurSkizze As Short = 4
    ''' <summary>
    ''' Ordinals 1 to 3 that match the order of the bits above (Rolladen 1, Jalousie 2,
    ''' Fliegengitter 3 against &amp;H1, &amp;H2, &amp;H4).
    ''' </summary>
    Public Const kiRolladen As Short = 1
    Public Const kiJalousie As Short = 2
    Public Const kiFliegengitter As Short = 3


    ' bsubsubsection KONSTRUKTION 50 - Konstruktionsbaumgruppe
    Public Const kiKonBezugUmriss As Short = 0

    ''' <summary>
    ''' The Bezug codes run 0 to 29 without gaps. Each part comes as a pair or a triple of units,
    ''' e.g. Bld as Qm 1, Lfm 2, Stk 3.
    ''' </summary>
    Public Const kiKonBezugBldQm As Short = 1
    Public Const kiKonBezugBldLfm As Short = 2
    Public Const kiKonBezugBldStk As Short = 3

    Public Const kiKonBezugBldFeldLfm As Short = 4
    Public Const kiKonBezugBldFeldQm As Short = 5

    Public Const kiKonBezugFlgQm As Short = 6
    Public Const kiKonBezugFlgLfm As Short = 7
    Public Const kiKonBezugFlgStk As Short = 8

    Public Const kiKonBezugGlasLfm As Short = 9
    Public Const kiKonBezugGlasQm As Short = 10
    Public Const kiKonBezugGlasStk As Short = 11

    Public Const kiKonBezugSprStk As Short = 12
    Public Const kiKonBezugSprLfm As Short = 13

    Public Const kiKonBezugGllStk As Short = 14
    Public Const kiKonBezugGllLfm As Short = 15
    Public Const kiKonBezugFuehrStk As Short = 16
    Public Const kiKonBezugFuehrLfm As Short = 17

    Public Const kiKonBezugAbFlStk As Short = 18
    Public Const kiKonBezugAbFlLfm As Short = 19

    Public Const kiKonBezugAufZuStk As Short = 20
    Public Const kiKonBezugAufZuLfm As Short = 21
    Public Const kiKonBezugKastenStk As Short = 22
    Public Const kiKonBezugKastenLfm As Short = 23
    Public Const kiKonBezugPanzerQm As Short = 24
    Public Const kiKonBezugPanzerStk As Short = 25
    Public Const kiKonBezugJalousieQm As Short = 26
    Public Const kiKonBezugJalousieStk As Short = 27
    Public Const kiKonBezugFliegenQm As Short = 28
    Public Const kiKonBezugFliegenStk As Short = 29

    ''' <summary>
    ''' kiKonAuswahlAlle (&amp;H3F = 63) equals kiKonAuswahlBld through kiKonAuswahlBldEinl (1 + 2 +
    ''' 4 + 8 + 16 + 32). kiKonAuswahlSonst, BockFB and HoeheBisBock reuse the bits of Rie, Kopp and
    ''' BldEinl.
    ''' </summary>
    Public Const kiKonAuswahlAlle As Short = &H3FS
    Public Const kiKonAuswahlBockFB As Short = &H10S
    Public Const kiKonAuswahlHoeheBisBock As Short = &H20S
    Public Const kiKonAuswahlSonst As Short = &H4S

    Public Const kiKonAuswahlBld As Short = &H1S
    Public Const kiKonAuswahlPf As Short = &H2S
    Public Const kiKonAuswahlRie As Short = &H4S
    Public Const kiKonAuswahlAufd As Short = &H8S
    Public Const kiKonAuswahlKopp As Short = &H10S
    Public Const kiKonAuswahlBldEinl As Short = &H20S
    ''' <summary>
    ''' The Auswahl groups from here on each start again at &amp;H1, so a bit means something only
    ''' within its own group.
    ''' </summary>
    Public Const kiKonAuswahlFlg As Short = &H1S
    Public Const kiKonAuswahlFlgEinl As Short = &H2S
    Public Const kiKonAuswahlFibEinl As Short = &H4S
    Public Const kiKonAuswahlFib As Short = &H1S
    Public Const kiKonAuswahlOhneFib As Short = &H2S
    Public Const kiKonAuswahlStulpFeld As Short = &H4S
    Public Const kiKonAuswahlSandwich As Short = &H1S
    Public Const kiKonAuswahlOhneSandwich As Short = &H2S
    ''' <summary>
    ''' Six bits: three for the Glasleiste sides with Fib and the same three shifted up by 3 for
    ''' those without Fib. For example, kiKonAuswahlOhneFibGllInnen (8) = kiKonAuswahlFibGllInnen *
    ''' 8.
    ''' </summary>
    Public Const kiKonAuswahlFibGllInnen As Short = &H1S
    Public Const kiKonAuswahlFibGllAussen As Short = &H2S
    Public Const kiKonAuswahlFibGllFalz As Short = &H4S
    Public Const kiKonAuswahlOhneFibGllInnen As Short = &H8S
    Public Const kiKonAuswahlOhneFibGllAussen As Short = &H10S
    Public Const kiKonAuswahlOhneFibGllFalz As Short = &H20S

    Public Const kiKonDefaultKeine As Short = &H0S
    ''' <summary>
    ''' &amp;H3FF = 1023 = kiKonDefaultAlleLagen (63) Or kiKonDefaultAlleLieferArten (960). The four
    ''' named sides give only 15, so the Lagen mask also includes the bits &amp;H10 and &amp;H20.
    ''' </summary>
    Public Const kiKonDefaultAlle As Short = &H3FFS
    Public Const kiKonDefaultAlleLagen As Short = &H3FS
    Public Const kiKonDefaultOben As Short = &H1S
    Public Const kiKonDefaultUnten As Short = &H2S
    Public Const kiKonDefaultLinks As Short = &H4S
    Public Const kiKonDefaultRechts As Short = &H8S
    ''' <summary>
    ''' &amp;H3C0 = 960 = &amp;H40 + &amp;H80 + &amp;H100 + &amp;H200, exactly the four
    ''' delivery-kind bits below.
    ''' </summary>
    Public Const kiKonDefaultAlleLieferArten As Short = &H3C0S
    Public Const kiKonDefaultInFertigung As Short = &H40S
    Public Const kiKonDefaultEigenMontage As Short = &H80S
    Public Const kiKonDefaultFremdMontage As Short = &H100S
    Public Const kiKonDefaultLoseGeliefert As Short = &H200S
    ''' <summary>
    ''' &amp;H1F = 31 = Sprossentyp 1 to 5 Or-ed together.
    ''' </summary>
    Public Const kiKonDefaultAlleSprossenTypen As Short = &H1FS
    Public Const kiKonDefaultSprTyp1 As Short = &H1S
    Public Const kiKonDefaultSprTyp2 As Short = &H2S
    Public Const kiKonDefaultSprTyp3 As Short = &H4S
    Public Const kiKonDefaultSprTyp4 As Short = &H8S
    Public Const kiKonDefaultSprTyp5 As Short = &H10S
    ''' <summary>
    ''' Nine line bits from 1 to 256. The % suffix on the later ones marks Integer literals that are
    ''' narrowed to Short, and all of them together give 511.
    ''' </summary>
    Public Const kiKonLinieAussen As Short = 1
    Public Const kiKonLinieInnen As Short = 2
    Public Const kiKonLinieLicht As Short = 4
    Public Const kiKonLinieGlas As Short = 8
    Public Const kiKonLinieGlasLicht As Short = 16
    Public Const kiKonLinieAufd As Short = 32%
    Public Const kiKonLinieKasten As Short = 64%
    Public Const kiKonLinieBeschlag As Short = 128%
    Public Const kiKonLinieFalz As Short = 256%
    ''' <summary>
    ''' The Konstruktions-IDs run 1 to 27 without gaps. A plain part and its W variant are
    ''' neighbours (Bld 4, BldW 5).
    ''' </summary>
    Public Const kiKonIdUmriss As Short = 1
    Public Const kiKonIdRahmen As Short = 2
    Public Const kiKonIdProfAufd As Short = 3
    Public Const kiKonIdProfBld As Short = 4
    Public Const kiKonIdProfBldW As Short = 5
    Public Const kiKonIdProfPf As Short = 6
    Public Const kiKonIdProfPfW As Short = 7
    Public Const kiKonIdProfRie As Short = 8
    Public Const kiKonIdProfRieW As Short = 9
    Public Const kiKonIdProfKopp As Short = 10
    Public Const kiKonIdProfBldEinl As Short = 11
    Public Const kiKonIdBldFeld As Short = 12
    Public Const kiKonIdBldFeldSeite As Short = 13
    Public Const kiKonIdFeld As Short = 14
    Public Const kiKonIdProfFlg As Short = 15
    Public Const kiKonIdProfFlgEinl As Short = 16
    Public Const kiKonIdProfFibEinl As Short = 17
    Public Const kiKonIdGlas As Short = 18
    Public Const kiKonIdSpr As Short = 19
    Public Const kiKonIdGll As Short = 20
    Public Const kiKonIdRollFuehr As Short = 21
    Public Const kiKonIdRollAufZu As Short = 22
    Public Const kiKonIdRollAbFl As Short = 23
    Public Const kiKonIdKasten As Short = 24
    Public Const kiKonIdPanzer As Short = 25
    Public Const kiKonIdJalousie As Short = 26
    Public Const kiKonIdFliegen As Short = 27
    ''' <summary>
    ''' The units run 1 to 3, and the Montage kinds that follow run 0 to 3 with
    ''' kiMontiertInFertigung at 0.
    ''' </summary>
    Public Const kiKonEinhStck As Short = 1
    Public Const kiKonEinhLfm As Short = 2
    Public Const kiKonEinhQm As Short = 3
    Public Const kiMontiertInFertigung As Short = 0
    Public Const kiEigenMontage As Short = 1
    Public Const kiFremdMontage As Short = 2
    Public Const kiLoseGeliefert As Short = 3
    ''' <summary>
    ''' Several text groups overlap here: kiDruTextSH1 to SH4 (1 to 4) have the same numbers as
    ''' kiDruTextHolz to kiDruTextEntwDueb, and kiDruTextXH0 is 0.
    ''' </summary>
    Public Const kiDruTextHolz As Short = 1
    Public Const kiDruTextGlas As Short = 2
    Public Const kiDruTextRolladen As Short = 3
    Public Const kiDruTextEntwDueb As Short = 4
    Public Const kiDruTextXH0 As Short = 0
    Public Const kiDruTextSH1 As Short = 1
    Public Const kiDruTextSH2 As Short = 2
    Public Const kiDruTextSH3 As Short = 3
    Public Const kiDruTextSH4 As Short = 4
    Public Const kiDruTextStandardGlas As Short = 1
    Public Const kiDruTextSonderGlas As Short = 2
    Public Const kiDruTextWienerFarbe As Short = 3
    Public Const kiDruTextWienerKbez As Short = 4
    ''' <summary>
    ''' The comparison operators are ordinals 0 to 5, used with =, not bits.
    ''' </summary>
    Public Const kiVglOpKleiner As Short = 0S
    Public Const kiVglOpGroesser As Short = 1
    Public Const kiVglOpKleinerGleich As Short = 2S
    Public Const kiVglOpGroesserGleich As Short = 3S
    Public Const kiVglOpGleich As Short = 4S
    Public Const kiVglOpUngleich As Short = 5S
    ''' <summary>
    ''' The correction bits are 2 ^ k of the matching kiVarFalz* number: Glas 2 = 2^1, Gll 4 = 2^2,
    ''' Dichtung 8 = 2^3, Glasfalz 16 = 2^4, Masskette 32 = 2^5. Bit &amp;H1 is not used.
    ''' </summary>
    Public Const kiKorrEinstGlas As Short = 2S
    Public Const kiKorrEinstGll As Short = 4S
    Public Const kiKorrEinstDichtung As Short = 8S
    Public Const kiKorrEinstGlasfalz As Short = 16S
    Public Const kiKorrEinstMasskette As Short = 32I
    ''' <summary>
    ''' Ordinals 1 to 10, where 1 to 5 correspond to the kiKorrEinst* bits above through 2 ^ n.
    ''' </summary>
    Public Const kiVarFalzEinstGlas As Short = 1S
    Public Const kiVarFalzEinstGll As Short = 2S
    Public Const kiVarFalzEinstDichtung As Short = 3S
    Public Const kiVarFalzEinstGlasfalz As Short = 4S
    Public Const kiVarFalzEinstMasskette As Short = 5S
    Public Const kiVarFalzZugabeHobel As Short = 6S
    Public Const kiVarFalzZugabeEndProf As Short = 7S
    Public Const kiVarFalzGlasfalzTiefe As Short = 8S
    Public Const kiVarFalzPgmNr As Short = 9S
    Public Const kiVarFalzSkizze As Short = 10S
    ''' <summary>
    ''' A separate ordinal set (1 to 4) that reuses the numbers of kiVarFalzEinstGlas to
    ''' kiVarFalzEinstGlasfalz.
    ''' </summary>
    Public Const kiVarFalzFlgI As Short = 1S
    Public Const kiVarFalzBldI As Short = 2S
    Public Const kiVarFalzFlgEinlA As Short = 3S
    Public Const kiVarFalzBldEinlA As Short = 4S


    ' subsubsection KONSTRUKTION 50 - Plausibilität
    ' Prüfwas (KSY15 bei Fehlern)
    Public Const kiPrfWasGrunddaten As Short = 1
    ''' <summary>
    ''' The check targets run 1 to 15 and continue at 20 to 22 for the Flügel profiles, so 16 to 19
    ''' are unassigned.
    ''' </summary>
    Public Const kiPrfWasPosition As Short = 2
    Public Const kiPrfWasElement As Short = 3
    Public Const kiPrfWasFeld As Short = 4
    Public Const kiPrfWasGlas As Short = 5
    Public Const kiPrfWasSprBenutzer As Short = 6
    Public Const kiPrfWasRolladen As Short = 7
    Public Const kiPrfWasJalousie As Short = 8
    Public Const kiPrfWasFliegengitter As Short = 9
    Public Const kiPrfWasProfRahmen As Short = 10
    Public Const kiPrfWasProfBld As Short = 11
    Public Const kiPrfWasProfBldW As Short = 12
    Public Const kiPrfWasProfPfRi As Short = 13
    Public Const kiPrfWasProfPfRiW As Short = 14
    Public Const kiPrfWasProfEv As Short = 15
    Public Const kiPrfWasProfFluegel As Short = 20
    Public Const kiPrfWasProfFlg As Short = 21
    Public Const kiPrfWasProfStulp As Short = 22

    ' Änderungsgrund: (KSY15 Auslöser)
    Public Const kiPrfChGrdBeschlag As Short = &H1S
    ''' <summary>
    ''' Twelve change-reason bits from &amp;H1 to &amp;H800. All of them together give &amp;HFFF =
    ''' 4095.
    ''' </summary>
    Public Const kiPrfChGrdMatPrL As Short = &H2S   ' --> nur Holzleisten
    Public Const kiPrfChGrdGlas As Short = &H4S   ' --> Glas
    Public Const kiPrfChGrdPrfGrp As Short = &H8S
    Public Const kiPrfChGrdVerglVar As Short = &H10S
    Public Const kiPrfChGrdVstVar As Short = &H20S
    Public Const kiPrfChGrdDichtsys As Short = &H40S
    Public Const kiPrfChGrdHolzart As Short = &H80S
    Public Const kiPrfChGrdAnstr As Short = &H100S
    Public Const kiPrfChGrdAusf As Short = &H200S
    Public Const kiPrfChGrdJalousieSys As Short = &H400S
    Public Const kiPrfChGrdFliegengitterSys As Short = &H800S

    ' Aufrufziel nach Änderung einer Position:
    Public Const kiPrfChToDoAufd As Short = &H1S
    Public Const kiPrfChToDoRahmenSys As Short = &H2S
    Public Const kiPrfChToDoDueb As Short = &H4S
    Public Const kiPrfChToDoEntw As Short = &H8S
    Public Const kiPrfChToDoJ As Short = &H10S
    Public Const kiPrfChToDoF As Short = &H20S
    Public Const kiPrfChToDoJBedienArt As Short = &H40S
    Public Const kiPrfChToDoFBedienArt As Short = &H80S

    ' Position:
    Public Const kiPrfChPosMass As Short = &H1S
    Public Const kiPrfChPosPixel As Short = &H2S
    Public Const kiPrfChPosKopp As Short = &H4S
    Public Const kiPrfChPosSpr As Short = &H8S
    Public Const kiPrfChPosEntw As Short = &H10S
    Public Const kiPrfChPosDueb As Short = &H20S
    Public Const kiPrfChPosRahmenSys As Short = &H40S
    Public Const kiPrfChPosAufd As Short = &H80S

    ' Aufrufziel nach Änderung von Fenstersystem in Komposition Flügelsystem:
    Public Const kiPrfChToDoAllesOhneFlgSys As Short = kiPrfChToDoAufd Or kiPrfChToDoRahmenSys Or kiPrfChToDoEntw Or kiPrfChToDoDueb Or kiPrfChToDoJ Or kiPrfChToDoF Or kiPrfChToDoJBedienArt Or kiPrfChToDoFBedienArt

    '16.10.92 neu Blatt6
    ' Fensstersystem in Komposition:
    Public Const kiPrfChToDoFluegelSys As Short = &H100S

    ' Flügelsystem
    Public Const kiPrfChFlgSys As Short = &H1S
    ''' <summary>
    ''' Five Flügelsystem change bits (&amp;H1 to &amp;H10), all together 31.
    ''' </summary>
    Public Const kiPrfChFlgBesArt As Short = &H2S
    Public Const kiPrfChFlgBesPara As Short = &H4S
    Public Const kiPrfChFlgEinl As Short = &H8S
    Public Const kiPrfChFlgSpr As Short = &H10S

    ' Glas
    Public Const kiPrfChGlasStandard As Short = &H1S
    ''' <summary>
    ''' Seven glass change bits (&amp;H1 to &amp;H40), all together 127.
    ''' </summary>
    Public Const kiPrfChGlasSonder As Short = &H2S
    Public Const kiPrfChGlasDicke As Short = &H4S
    Public Const kiPrfChGlasSzr As Short = &H8S
    Public Const kiPrfChGlasModell As Short = &H10S
    Public Const kiPrfChGlasWiener As Short = &H20S
    Public Const kiPrfChGlasWienerFarbe As Short = &H40S

    ' bsubsubsection konstruktion50 - RolladenSystem
    Public Const kiPrfChRolSys As Short = &H1S
    ''' <summary>
    ''' Ten Rolladen change bits (&amp;H1 to &amp;H200), all together &amp;H3FF = 1023.
    ''' </summary>
    Public Const kiPrfChRolKastenSys As Short = &H2S
    Public Const kiPrfChRolPanzerSys As Short = &H4S
    Public Const kiPrfChRolKasten As Short = &H8S
    Public Const kiPrfChRolAnsO As Short = &H10S
    Public Const kiPrfChRolAnsU As Short = &H20S
    Public Const kiPrfChRolPanzer As Short = &H40S
    Public Const kiPrfChRolBedienSys As Short = &H80S
    Public Const kiPrfChRolBedienung As Short = &H100S
    Public Const kiPrfChRolLeisten As Short = &H200S

    ' 20.05.2010- Jalousie Fliegengitter Blatt 8
    ' Jalousie/Fliegengitter
    Public Const kiPrfChJFSysAusf As Short = &H1S
    ''' <summary>
    ''' Two Jalousie/Fliegengitter change bits, so both can be reported at once (3).
    ''' </summary>
    Public Const kiPrfChJFBedienArt As Short = &H2S


    ' subsubsection konstruktion50 - Servicemodul
    Public Const kiPrfChAenderung As Short = &H1S

    ' Ausgabe eines Profils in eine Klartextdatei
    Public Const kiPrfIdNrAufd2 As Integer = 1000I
    ''' <summary>
    ''' These ID bases are Integer because 100000, 1000000 and 2000000 exceed Short.MaxValue
    ''' (32767). From kiPrfIdNrAufd the bases step by 10000. kiPrfIdNrAufd2 (1000) lies below them,
    ''' while Alu and Verbund sit far above at 1000000 and 2000000.
    ''' </summary>
    Public Const kiPrfIdNrAufd As Integer = 10000I
    Public Const kiPrfIdNrKopp As Integer = 20000I
    Public Const kiPrfIdNrBld As Integer = 30000I
    Public Const kiPrfIdNrBldW As Integer = 40000I
    Public Const kiPrfIdNrPfRi As Integer = 50000I
    Public Const kiPrfIdNrPfRiW As Integer = 60000I
    Public Const kiPrfIdNrFlg As Integer = 70000I
    Public Const kiPrfIdNrEinl As Integer = 80000I
    Public Const kiPrfIdNrBldZus As Integer = 90000I
    Public Const kiPrfIdNrFlgZus As Integer = 100000I
    Public Const kiPrfIdNrAlu As Integer = 1000000I
    Public Const kiPrfIdNrVerbund As Integer = 2000000I


    'subsubsection kONSTRUKTION50-TuerblattKonflikt
    ' typen
    Public Const kiEinsatzFuellung As Short = 0
    ''' <summary>
    ''' The filling types run 0 to 2. The Zul* values below are the matching bits 2 ^ type: Einsatz
    ''' 0 → 1, Einseitig 1 → 2, Beidseitig 2 → 4.
    ''' </summary>
    Public Const kiEinseitigeAufsatzFuellung As Short = 1
    Public Const kiBeidseitigeAufsatzFuellung As Short = 2

    Public Const kiZulEinsatzFuellung As Short = 1
    Public Const kiZulEinseitigeAufsatzFuellung As Short = 2
    Public Const kiZulBeidseitigeAufsatzFuellung As Short = 4
    ''' <summary>
    ''' 2 Or 1 Or 4 = 7, so all three filling kinds are allowed.
    ''' </summary>
    Public Const kiZulEinsatzPlusAufsatz As Short = kiZulEinseitigeAufsatzFuellung _
         Or kiZulEinsatzFuellung Or kiZulBeidseitigeAufsatzFuellung

    'GLKTYP
    Public Const kiHaustuer As Short = 0
    ''' <summary>
    ''' kiHaustuer (0) and the two Seitenteile (1, 2) are ordinals, and the material kinds that
    ''' follow reuse 0 and 1.
    ''' </summary>
    Public Const kiSeitenteilLinks As Short = 1
    Public Const kiSeitenteilRechts As Short = 2

    Public Const kiTuerKunststoff As Short = 0
    Public Const kiTuerAluminium As Short = 1

    'camino 
    Public Const kiBody As Short = 0
    ''' <summary>
    ''' The view and sheet codes run 0 to 4 with kiBody at 0.
    ''' </summary>
    Public Const kiViewIn As Short = 1
    Public Const kiViewOut As Short = 2
    Public Const kiSheetIn As Short = 3
    Public Const kiSheetOut As Short = 4

    ''' <summary>
    ''' Ordinals 0 to 2, and the dimension pair that follows (kiTFGbreite 0, kiTFGhoehe 1) reuses 0
    ''' and 1.
    ''' </summary>
    Public Const kiTFGaussen As Short = 0
    Public Const kiTFGinnen As Short = 1
    Public Const kiTFGglas As Short = 2

    Public Const kiTFGbreite As Short = 0
    Public Const kiTFGhoehe As Short = 1

    ' kiTFGImSinnUZ
    Public Const kiInnenOeffnend As Short = 1
    Public Const kiAussenOeffnend As Short = 2

    ' Masskettenmodi 
    Public Const kiMassAussenNurUnten As Short = 1
    ''' <summary>
    ''' Four bits (1, 2, 4, 8) for the dimension-chain modes, so an outer and an inner mode can be
    ''' set together, e.g. kiMassAussenAlle Or kiMassInnenNurUnten = 6.
    ''' </summary>
    Public Const kiMassAussenAlle As Short = 2
    Public Const kiMassInnenNurUnten As Short = 4
    Public Const kiMassInnenAlle As Short = 8

    ''' <summary>
    ''' The data fields run 1 to 19 without gaps.
    ''' </summary>
    Public Const kiTFGDatenFeld As Short = 1
    Public Const kiTFGDatenModell As Short = 2
    Public Const kiTFGDatenBez As Short = 3
    Public Const kiTFGDatenGlas As Short = 4
    Public Const kiTFGDatenUg As Short = 5
    Public Const kiTFGDatenPsi As Short = 6
    Public Const kiTFGDatenDicke As Short = 7
    Public Const kiTFGDatenText As Short = 8
    Public Const kiTFGDatenZubehoer As Short = 9
    Public Const kiTFGDatenMehrpreisBez As Short = 10
    Public Const kiTFGDatenLayer As Short = 11
    Public Const kiTFGDatenSockelblech As Short = 12
    Public Const kiTFGDatenPreis As Short = 13
    Public Const kiTFGDatenBestellGuid As Short = 14
    Public Const kiTFGDatenUp As Short = 15
    Public Const kiTFGDatenBrHoe As Short = 16
    Public Const kiTFGDatenFertigungsZeit As Short = 17
    Public Const kiTFGDatenSortKz As Short = 18
    Public Const kiTFGDatenBlockmass As Short = 19

    'subsubsection KONSTRUKTION50-Hauptautomatik
    ' Verlust flügelweise Glas-Eigenschaftsklasse
    Public Const kiGlasWaermeschutz As Short = &H1S
    ''' <summary>
    ''' Ten glass property bits from &amp;H1 to &amp;H200, all together &amp;H3FF = 1023.
    ''' </summary>
    Public Const kiGlasSonnenschutz As Short = &H2S
    Public Const kiGlasSelbstreinigend As Short = &H4S
    Public Const kiGlasEntspiegelt As Short = &H8S
    Public Const kiGlasVerspiegelt As Short = &H10S
    Public Const kiGlasSchallschutz As Short = &H20S
    Public Const kiGlasDurchwurfhemmend As Short = &H40S
    Public Const kiGlasDurchbruchhemmend As Short = &H80S
    Public Const kiGlasUeberKopfAusstattung As Short = &H100S
    Public Const kiGlasStufenglasZulassung As Short = &H200S

    ' Änderungsflag bei Glasaufbau
    Public Const kiGlasAufbauChanged As Short = &H1S
    ''' <summary>
    ''' The Glasaufbau, Scheibe and Sonder-Scheibe change flags each start again at &amp;H1 and
    ''' &amp;H2, so the same bit means something different in each flag word.
    ''' </summary>
    Public Const kiGlasRandVerbundChanged As Short = &H2S

    ' Änderungsflag bei Scheibe
    Public Const kiScheibeChanged As Short = &H1S
    Public Const kiScheibeDickeChanged As Short = &H2S
    ' Änderungsflag bei Sonder-Scheibe
    Public Const kiSzrChanged As Short = &H1S
    Public Const kiSzrDickeChanged As Short = &H2S
    Public Const kiRandVerbundChanged As Short = &H1S
    Public Const kiSekDichtungChanged As Short = &H2S

    'Position Skizzen
    Public Const kiAussenSkizze As Short = 1S
    Public Const kiInnenSkizze As Short = 2S

    ''' <summary>
    ''' Five glass kind bits (&amp;H1 to &amp;H10) and kiF2TuerBlatt at &amp;H40. &amp;H20 is not
    ''' used here.
    ''' </summary>
    Public Const kiF2Glas As Short = &H1S
    Public Const kiF2Fuellung As Short = &H2S
    Public Const kiF2Sandwich As Short = &H4S
    Public Const kiF2FertigFuellung As Short = &H8S
    Public Const kiF2GlasProdukt As Short = &H10S

    ''' <summary>
    ''' 1 Or 2 Or 8 Or 16 = 27. It leaves out only kiF2Sandwich (&amp;H4).
    ''' </summary>
    Public Const kiF2GlasOhneSandwich As Short = kiF2Glas Or kiF2Fuellung Or kiF2FertigFuellung _
         Or kiF2GlasProdukt
    ''' <summary>
    ''' 27 Or 4 = 31, all five glass kinds. kiF2TuerBlatt (&amp;H40) is not included.
    ''' </summary>
    Public Const kiF2GlasAlle As Short = kiF2GlasOhneSandwich Or kiF2Sandwich
    Public Const kiF2TuerBlatt As Short = &H40S

    Public Const kiGlasSprosseKeyChanged As Short = &H1S
    Public Const kiGlasSprosseFarbKeyChanged As Short = &H2S
    Public Const kiGlasSprosseFarbWerteChanged As Short = &H4S
    ''' <summary>
    ''' &amp;H2 Or &amp;H4 = 6, so a test with And against this value is true when either the colour
    ''' key or the colour values changed.
    ''' </summary>
    Public Const kiGlasSprosseFarbeChanged As Short = kiGlasSprosseFarbKeyChanged Or _
        kiGlasSprosseFarbWerteChanged
    Public Const kiGlasSprosseFarbeAusAbstHalter As Short = &H8S
    Public Const kiGlasSprosseFarbeAussenChanged As Short = &H10S
    Public Const kiGlasSprosseFarbeInnenChanged As Short = &H20S

    ' Positions-Aufrufe
    Public Const kiLesePosition As Short = &H1S
    ''' <summary>
    ''' Three separate call bits, so read, calculate and ignore-filling can be requested together
    ''' (7).
    ''' </summary>
    Public Const kiBerechnePosition As Short = &H2S
    Public Const kiIgnoriereFuellung As Short = &H4S

    ' Positions-Bemassung
    Public Const kiBemAnkerPunktXbestimmt As Short = 1S
    Public Const kiBemAnkerPunktYbestimmt As Short = 2S

    ' Sprossen-Gebilde
    Public Const kiSprGebildeLinie As Short = 1S
    ''' <summary>
    ''' The Sprossen shapes run 1 to 4, and the two quarter-circle values that follow reuse 1 and 2.
    ''' </summary>
    Public Const kiSprGebildeBogen As Short = 2S
    Public Const kiSprGebildeKorbbogen As Short = 3S
    Public Const kiSprGebildeKreis As Short = 4S

    ' Viertelkreis-Sprossen-Teilung (Feldstufe 1, Faltblatt 24)
    Public Const kiSprGebildeViertelkreisBreite As Short = 1
    Public Const kiSprGebildeViertelkreisHoehe As Short = 2

    ' kynPosJbfsdName : Positions-Skizze 
    Public Const kiZpProfAufd As Short = 1S
    ''' <summary>
    ''' The sketch profile numbers run 1 to 23 without gaps. Paired A/I variants are neighbours
    ''' (Spr2A 13, Spr2I 14).
    ''' </summary>
    Public Const kiZpProfZusAufd As Short = 2S
    Public Const kiZpProfEv As Short = 3S
    Public Const kiZpProfBld As Short = 4S
    Public Const kiZpProfBldW As Short = 5S
    Public Const kiZpProfPfRie As Short = 6S
    Public Const kiZpProfPfRieW As Short = 7S
    Public Const kiZpProfFlg As Short = 8S
    Public Const kiZpProfStulp As Short = 9S
    Public Const kiZpProfBldEinl As Short = 10S
    Public Const kiZpProfFlgEinl As Short = 11S
    Public Const kiZpProfSpr1 As Short = 12S
    Public Const kiZpProfSpr2A As Short = 13S
    Public Const kiZpProfSpr2I As Short = 14S
    Public Const kiZpProfSprSteg As Short = 15S
    Public Const kiZpProfSpr3 As Short = 16S
    Public Const kiZpProfSpr45A As Short = 17S
    Public Const kiZpProfSpr45I As Short = 18S
    Public Const kiZpProfSprAlu As Short = 19S
    Public Const kiZpProfSprRahmen As Short = 20S
    Public Const kiZpProfSystemBld As Short = 21S
    Public Const kiZpProfSystemEv As Short = 22S
    Public Const kiZpProfZusEinl As Short = 23S

    ' Aufrufziel nach Änderung einer Loesungswegen-Position: 
    Public Const kiVerwSegmentLS As Short = 1S
    ''' <summary>
    ''' Ordinals 1 to 5 for the follow-up target after a Loesungswege change.
    ''' </summary>
    Public Const kiVerwProfilteilenLS As Short = 2S
    Public Const kiVerwYsprosseLS As Short = 3S
    Public Const kiVerwAnkerpunktLS As Short = 4S
    Public Const kiVerwGlasleisteLS As Short = 5S

    ' subsubsection KONSTRUKTION 50 - Angleichen 
    ' Angleichen, Anlegen fehlende Glasleisten: Fenstersystem bzw. -Position
    Public Const kiAnlGllRahmen As Short = 1S
    ''' <summary>
    ''' Ordinals 1 to 4 for where missing Glasleisten are created.
    ''' </summary>
    Public Const kiAnlGllFluegel As Short = 2S
    Public Const kiAnlGllEinleger As Short = 3S
    Public Const kiAnlGllSprosse As Short = 4S

    ' kySysKomp ID-Nr. für zu übertragende Positionsdaten zulässigen 
    ' Positionstypen als Ziel-Skizzen eines Komposit-Systems 
    Public Const kyFormelGD_GE As Short = 1S
    ''' <summary>
    ''' kyFormelGD_UM and kyFormelGD_ST share 2. The kyFormel* set that follows starts again at 1,
    ''' so the two sets overlap numerically.
    ''' </summary>
    Public Const kyFormelGD_UM As Short = 2S
    Public Const kyFormelGD_ST As Short = 2S ' -> Bemassungsvorschriften des Umrisses, Bst = kyFormelGD_UM
    Public Const kyFormelGD_SW As Short = 3S
    Public Const kyFormelGD_SS As Short = 4S
    Public Const kyFormelGD_SZ As Short = 5S
    Public Const kyFormelGSGS As Short = 1S
    Public Const kyFormelSDwSZs As Short = 2S
    Public Const kyFormelSZwSDs As Short = 3S
    Public Const kyFormelSZwSZs As Short = 4S
    Public Const kyFormelUM As Short = 5S


    ' subsubsection konstruktion50 - Umwandlung (Beschichtungsgruppen)
    Public Const kiBgrpFarbneutral As Short = 0S
    ''' <summary>
    ''' The coating groups run 0 to 4, and kiBgrpFarbeAussenUndInnen (3) equals kiBgrpFarbeAussen Or
    ''' kiBgrpFarbeInnen numerically. The three coating kinds that follow run 1 to 3.
    ''' </summary>
    Public Const kiBgrpFarbeAussen As Short = 1S
    Public Const kiBgrpFarbeInnen As Short = 2S
    Public Const kiBgrpFarbeAussenUndInnen As Short = 3S
    Public Const kiBgrpFarbeFalz As Short = 4S
    Public Const kiStandardBeschichtung As Short = 1S
    Public Const kiSonderBeschichtung As Short = 2S
    Public Const kiFremdBeschichtung As Short = 3S

    ' subsubsection konstruktion50 - Anodisieren
    Public Const kiTechAbwicklung As Short = 0S
    ''' <summary>
    ''' Ordinals 0 to 4 for the processing kinds, and the price basis that follows reuses 0 and 1.
    ''' </summary>
    Public Const kiMechAbwicklung As Short = 1S
    Public Const kiKompMechAbwicklung As Short = 2S
    Public Const kiKompTechAbwicklungEloxal As Short = 3S
    Public Const kiKompTechAbwicklung As Short = 4S


    Public Const kiAbwicklungsPreis As Short = 0S
    Public Const kiLaengenPreis As Short = 1S

    ' subsubsection konstruktion50 - Verbinder-Automatik
    ' Verbinder-Modus
    Public Const kiModusVerbindervariante As Short = 1
    ''' <summary>
    ''' A two-value switch (1, 2) for the Verbinder mode.
    ''' </summary>
    Public Const kiModusVerbinder As Short = 2

    ' Verbinder-Kennzeichen
    Public Const kiVerbinderKzUnzulaessig As Short = 0
    ''' <summary>
    ''' The Verbinder marks have only two named values, 0 for not allowed and 14.
    ''' </summary>
    Public Const kiVerbinderLetzteLage As Short = 14 '(kyArtRi + kyArtBl + kyArtAn)

    ' Verbinder-Koordinaten
    Public Const klVerbinderLO As Integer = 10920I
    ''' <summary>
    ''' klVerbinderRU (21840) is exactly twice klVerbinderLO (10920). Both are Integer.
    ''' </summary>
    Public Const klVerbinderRU As Integer = 21840I


    ' subsubsection konstruktion50 - Ueberfuehrung
    ' Index-Nr. für Nummernkombinationen zur Bildung der Profilnumern 
    Public Const kiUfKombiNrRahmenFib As Short = 1S
    ''' <summary>
    ''' The combination indices run 1 to 11 without gaps.
    ''' </summary>
    Public Const kiUfKombiNrRahmenFlg As Short = 2S
    Public Const kiUfKombiNrAufdRahmenFib As Short = 3S
    Public Const kiUfKombiNrAufdRahmenFlg As Short = 4S
    Public Const kiUfKombiNrFlgPfRiFlg As Short = 5S
    Public Const kiUfKombiNrFibPfRiFib As Short = 6S
    Public Const kiUfKombiNrFibPfRiFlg As Short = 7S
    Public Const kiUfKombiNrFlgStulpFlg As Short = 8S
    Public Const kiUfKombiNrSprosse As Short = 9S
    Public Const kiUfKombiNrKopplung As Short = 10S
    Public Const kiUfKombiNrAufdopplung As Short = 11S
    ' ki_uf_prof_anz :maximale Anzahl aufzubereitender Profile (Profilgruppen)
    ' ki_uf_prof :Profilgruppen-Indizes
    Public Const kiUfProfAnz As Short = 14S
    ''' <summary>
    ''' The profile-group indices run 1 to 14, and kiUfProfAnz (14) is both their count and their
    ''' highest value, so it can bound a 1-based array with one slot per group.
    ''' </summary>
    Public Const kiUfProfAufd As Short = 1S
    Public Const kiUfProfBld As Short = 2S
    Public Const kiUfProfPfRi As Short = 3S
    Public Const kiUfProfBldEinl As Short = 4S
    Public Const kiUfProfFlg As Short = 5S
    Public Const kiUfProfStulp As Short = 6S
    Public Const kiUfProfFlgEinl As Short = 7S
    Public Const kiUfProfSpr As Short = 8S
    Public Const kiUfProfKopp As Short = 9S
    Public Const kiUfProfVerglasung As Short = 10S
    Public Const kiUfProfGlasdicke As Short = 11S
    Public Const kiUfProfBldW As Short = 12S
    Public Const kiUfProfPfRiW As Short = 13S
    Public Const kiUfProfFibEinl As Short = 14S


    ' Wechselteile
    Public Const kiUfProfSchneideAlle As Short = 1
    ''' <summary>
    ''' A two-value switch (1, 2) for cutting all parts or only the frame.
    ''' </summary>
    Public Const kiUfProfSchneideNurRahmen As Short = 2

    ' bsubsubsection_KONSTRUKTION_50 - Umwandlung - Auftragsdatei
    Public Const kiBstNrTab2farbigStandard As Short = 0S
    ''' <summary>
    ''' The table numbers run 0 to 8. Two-colour Standard, Sonder and Fremd take 0 to 2 and
    ''' one-colour takes 3 to 5, three higher. Each two-colour number is one less than
    ''' kiStandardBeschichtung to kiFremdBeschichtung (1 to 3).
    ''' </summary>
    Public Const kiBstNrTab2farbigSonder As Short = 1S
    Public Const kiBstNrTab2farbigFremd As Short = 2S
    Public Const kiBstNrTab1farbigStandard As Short = 3S
    Public Const kiBstNrTab1farbigSonder As Short = 4S
    Public Const kiBstNrTab1farbigFremd As Short = 5S
    Public Const kiBstNrTabDichtung As Short = 6S
    Public Const kiBstNrTabSonderteile As Short = 7S
    Public Const kiBstNrTabFarbneutral As Short = 8S
    ''' <summary>
    ''' A separate field numbering (0 to 13) that reuses the small numbers of the table set above.
    ''' The two alignment values at the end reuse 0 and 1 again.
    ''' </summary>
    Public Const kiBstNrProfNr As Short = 0
    Public Const kiBstNrBestKodeProfNr As Short = 1

    Public Const kiBstNrAusfNr As Short = 2
    Public Const kiBstNrBestKodeOberfl As Short = 3
    Public Const kiBstNrKbezFarbe As Short = 4
    Public Const kiBstNrKbezFarbeAussen As Short = 5
    Public Const kiBstNrKbezFarbeInnen As Short = 6
    Public Const kiBstNrFarbkode As Short = 7
    Public Const kiBstNrFarbkodeAussen As Short = 8
    Public Const kiBstNrFarbkodeInnen As Short = 9
    Public Const kiBstNrBestKodeBeschichter As Short = 10
    Public Const kiBstNrBestKodeBeschichterAussen As Short = 11
    Public Const kiBstNrBestKodeBeschichterInnen As Short = 12
    Public Const kiBstNrKeineFuellmarke As Short = 13
    Public Const kiBstNrAusrichtungRechts As Short = 0S
    Public Const kiBstNrAusrichtungLinks As Short = 1S

    'subsubsection KONSTRUKTION50-Position-Nachverarbeitung
    Public Const kiTFartProfPos As Short = 1
    ''' <summary>
    ''' The processing kinds run 1 to 4.
    ''' </summary>
    Public Const kiTFartElement As Short = 2
    Public Const kiTFartFluegel As Short = 3
    Public Const kiTFartFIB As Short = 4

    ''' <summary>
    ''' kiTFwasAlles is 0 while the other four are bits (1, 2, 4, 8). A test with And against
    ''' kiTFwasAlles is always 0, so it has to be checked with =.
    ''' </summary>
    Public Const kiTFwasAlles As Short = 0S
    Public Const kiTFwasFibfeld As Short = 1S
    Public Const kiTFwasProfile As Short = 2S
    Public Const kiTFwasFuellung As Short = 4S
    Public Const kiTFwasBeschlag As Short = 8S

    'subsubsection KONSTRUKTION50-Rollladen
    'Rolladenpositionen 
    Public Const kiRollAusfFuehrung As Short = 1S
    ''' <summary>
    ''' The Rolladen positions run 1 to 5.
    ''' </summary>
    Public Const kiRollAusfKasten As Short = 2S
    Public Const kiRollAusfKastenblende As Short = 3S
    Public Const kiRollAusfPanzer As Short = 4S
    Public Const kiRollAusfPanzerEndstab As Short = 5S

    ' Verwendung des Rolladenkastens
    Public Const kiRollAusfKastenVw1farbig As Short = 4S
    ''' <summary>
    ''' Isolated values (4, 7, 11) rather than a sequence, so they are matched exactly.
    ''' </summary>
    Public Const kiRollAusfKastenVwDichtung As Short = 7S
    Public Const kiRollAusfKastenVwSonder As Short = 11S


    'subsubsection Typenklassen
    Public Const kiTkkKasten As Short = 1
    ''' <summary>
    ''' The type classes run 1 to 20 without gaps and then step by 10 for the Dichtungen (30, 40,
    ''' 50). After that they continue at 61 to 82 with gaps, then 90 and 1000.
    ''' </summary>
    Public Const kiTkkAufdopplung As Short = 2
    Public Const kiTkkEvProfil As Short = 3
    Public Const kiTkkRahmen As Short = 4
    Public Const kiTkkWechselRahmen As Short = 5
    Public Const kiTkkPfosten As Short = 6
    Public Const kiTkkWechselPfosten As Short = 7
    Public Const kiTkkEinleger As Short = 8
    Public Const kiTkkFluegel As Short = 9
    Public Const kiTkkVbFlgInnen As Short = 10
    Public Const kiTkkVbFlgAussen As Short = 11
    Public Const kiTkkStulp As Short = 12
    Public Const kiTkkSprosse As Short = 13
    Public Const kiTkkSprosseInnen As Short = 14
    Public Const kiTkkSprosseAussen As Short = 15
    Public Const kiTkkSprRahmen As Short = 16
    Public Const kiTkkGllInnen As Short = 17
    Public Const kiTkkGllAussen As Short = 18
    Public Const kiTkkGllFalz As Short = 19
    Public Const kiTkkGlasDichtung As Short = 20
    Public Const kiTkkFlgDichtung As Short = 30
    Public Const kiTkkBldDichtung As Short = 40
    Public Const kiTkkStulpDichtung As Short = 50
    Public Const kiTkkStulpZusatz As Short = 61
    Public Const kiTkkPfSysTeil As Short = 62
    Public Const kiTkkRollFuehr As Short = 63
    Public Const kiTkkRollZusatz As Short = 64
    Public Const kiTkkRollAufsatz As Short = 65
    Public Const kiTkkRollAbroll As Short = 66
    Public Const kiTkkRollFlatter As Short = 67
    Public Const kiTkkAchseKopplung As Short = 68
    Public Const kiTkkUmrissKante As Short = 69 ' *** wegen Dachschraege ***
    ''' <summary>
    ''' This refers to the constant on the next line and gets its value 70, so kiTkkDummyPfosten and
    ''' kiTkkKlinkschieneRahmen cannot be told apart by value.
    ''' </summary>
    Public Const kiTkkDummyPfosten As Short = kiTkkKlinkschieneRahmen
    Public Const kiTkkKlinkschieneRahmen As Short = 70
    Public Const kiTkkKlinkschieneRiegel As Short = 72
    Public Const kiTkkKlinkschieneBldeinleger As Short = 74
    Public Const kiTkkWinkelschiene As Short = 77
    Public Const kiTkkRegenschiene As Short = 78
    Public Const kiTkkGlashalteprofil As Short = 79
    Public Const kiTkkFuellprofil As Short = 80
    Public Const kiTkkFlgAbdeckprofil As Short = 81
    Public Const kiTkkSprAbdeckprofil As Short = 82
    Public Const kiTkkVerstaerkung As Short = 90
    Public Const kiTkkGeteiltesProfil As Short = 1000

    ' Bearbeitungsmodi von Profilen 
    Public Const kiTkkBearbGehrung As Short = 0S
    ''' <summary>
    ''' kiTkkBearbGehrung (0) and kiTkkBearbKorrektur (1) form a two-value switch.
    ''' </summary>
    Public Const kiTkkBearbKorrektur As Short = 1S

    ' Falzzugriff 
    Public Const kiTkkFalzZugriffVerglasung As Short = 1
    Public Const kiTkkFalzZugriffRahmen As Short = 2


    'subsubsection Umlenkung
    Public Const kiUmlAusfuehren As Short = 1
    ''' <summary>
    ''' kiUmlAusfuehren (1) and kiUmlNichtLieferbar (2). The Beschichtung settings below restart at
    ''' 0 for "behalten".
    ''' </summary>
    Public Const kiUmlNichtLieferbar As Short = 2
    'Beschichtungsart
    Public Const kiUmlBeschichtungsArtBehalten As Short = 0
    Public Const kiUmlBeschichtungsArtStandard As Short = 1
    'Beschichtung    
    Public Const kiUmlBeschichtungBehalten As Short = 0
    ''' <summary>
    ''' The Beschichtung settings are ordinals 0 to 3, where 0 keeps the current coating.
    ''' </summary>
    Public Const kiUmlBeschichtungBeideAussen As Short = 1
    Public Const kiUmlBeschichtungBeideInnen As Short = 2
    Public Const kiUmlBeschichtungAussenInnenTauschen As Short = 3
    'Farbe - Falz             
    Public Const kiUmlFarbeNehmeAusUmlenkung As Short = 1
    ''' <summary>
    ''' The Falz colour values (1, 2) and the Rahmen/Flügel colour values below (4 to 32) use
    ''' different bits. One Short can therefore carry one choice from each, e.g.
    ''' kiUmlFarbeNehmeAusUmlenkung Or kiUmlFarbeBeideInnen = 17.
    ''' </summary>
    Public Const kiUmlFarbeAusStandardbeschichtung As Short = 2
    'Farbe Rahmen/Flügel      
    Public Const kiUmlFarbeBeibehalten As Short = 4
    Public Const kiUmlFarbeBeideAussen As Short = 8
    Public Const kiUmlFarbeBeideInnen As Short = 16
    Public Const kiUmlFarbeInnenAussenTauschen As Short = 32


    'subsubsection_KONSTRUKTION_50 - Profilstruktur
    Public Const kiProfilNurInnenOeffnend As Short = 1
    ''' <summary>
    ''' A two-value switch (1, 2) for the opening direction of the profile.
    ''' </summary>
    Public Const kiProfilNurAussenOeffnend As Short = 2


    'subsubsection Stulp
    Public Const kiErstaufgehend As Short = 1
    ''' <summary>
    ''' Four bits (1, 2, 4, 8). Their full combination is kiStulpReihenfolge below.
    ''' </summary>
    Public Const kiZweitaufgehend As Short = 2
    Public Const kiLinksObenErstaufgehend As Short = 4
    Public Const kiRechtsUntenErstaufgehend As Short = 8
    ''' <summary>
    ''' 1 Or 2 Or 4 Or 8 = 15, so And with it keeps exactly the four Stulp order bits.
    ''' </summary>
    Public Const kiStulpReihenfolge As Short = kiErstaufgehend Or kiZweitaufgehend _
        Or kiLinksObenErstaufgehend Or kiRechtsUntenErstaufgehend

    'subsubsection Eigenzusammensetzung
    'Eigenzusammensetzung Position langes Elementhoehenmass
    Public Const kiBesAutoHalbMassR As Short = 0
    ''' <summary>
    ''' The positions run 0 to 14 without gaps, in R/F pairs for HalbMass, TiefenFeld, MaterialFeld
    ''' and ProfilGedreht. kiBesAutoOffsetElement below is an alias of kiBesAutoSchattenNut (14).
    ''' </summary>
    Public Const kiBesAutoHalbMassF As Short = 1
    Public Const kiBesAutoTiefenFeldR As Short = 2
    Public Const kiBesAutoTiefenFeldF As Short = 3
    Public Const kiBesAutoMaterialFeldR As Short = 4
    Public Const kiBesAutoMaterialFeldF As Short = 5
    Public Const kiBesAutoStichMass As Short = 6
    Public Const kiBesAutoAufdeckMass As Short = 7
    Public Const kiBesAutoProfilGedrehtR As Short = 8
    Public Const kiBesAutoProfilGedrehtF As Short = 9
    Public Const kiBesAutoFreiMassInnenF As Short = 10
    Public Const kiBesAutoFreiMassAussenF As Short = 11
    Public Const kiBesAutoFreiMassInnenR As Short = 12
    Public Const kiBesAutoFreiMassAussenR As Short = 13
    Public Const kiBesAutoSchattenNut As Short = 14

    'Eigenzusammensetzung Position Berechnung Element Offsetsystem
    Public Const kiBesAutoOffsetElement As Short = kiBesAutoSchattenNut
    ''' <summary>
    ''' kiBesAutoElementBreite (1) and kiBesAutoElementHoehe (2) reuse the numbers of
    ''' kiBesAutoHalbMassF and kiBesAutoTiefenFeldR, so they only have meaning together with
    ''' kiBesAutoOffsetElement.
    ''' </summary>
    Public Const kiBesAutoElementBreite As Short = 1
    Public Const kiBesAutoElementHoehe As Short = 2

    'Eigenzusammensetzung Buttonleisten von den Standardkonstruktionen
    Public Const kiBesKonTypPanel As Short = 1
    ''' <summary>
    ''' kiBesKonTypPanel and kiEigenZusRahmen are both 1, and the Eigenzusammensetzung kinds run 1
    ''' to 4.
    ''' </summary>
    Public Const kiEigenZusRahmen As Short = 1
    Public Const kiEigenZusFluegel As Short = 2
    Public Const kiEigenZusProfil As Short = 3
    Public Const kiEigenZusStd As Short = 4

    'Einlegerteilen
    'Physische Flügelsysteme
    Public Const kiEinlTeilenFluegel As Short = 0
    ''' <summary>
    ''' Ordinals 0 to 2 for the physical Flügel systems, with kiEinlTeilenFluegel at 0.
    ''' </summary>
    Public Const kiEinlTeilenVerbundFluegel As Short = 1
    Public Const kiEinlTeilenAluFluegel As Short = 2

    'Eigenzusammensetzung Auswahl Bauenartikeln auf Statik 1 und 2
    Public Const kiBesArtikelFluegel As Short = 1
    ''' <summary>
    ''' A two-value switch (1, 2) for Flügel or Rahmen articles.
    ''' </summary>
    Public Const kiBesArtikelRahmen As Short = 2

    'Verhalten von Dreh- und Pivotpunkte
    Public Const kiPivotMittig As Short = &H1S
    ''' <summary>
    ''' Seven pivot bits from &amp;H1 to &amp;H40, all together 127. A mittig, vertical pivot, for
    ''' example, is kiPivotMittig Or kiPivotAchseVertikal = 5.
    ''' </summary>
    Public Const kiPivotVariabel As Short = &H2S
    Public Const kiPivotAchseVertikal As Short = &H4S
    Public Const kiPivotAchseHorizontal As Short = &H8S
    Public Const kiPivotKreis As Short = &H10S
    Public Const kiPivotKreisLinksOben As Short = &H20S
    Public Const kiPivotKreisRechtsUnten As Short = &H40S

    'Zusabuefteule_bei_der_Flügelgruppenabgleichung
    Public Const kiAngleichenEinstFlgBes As Short = &H1S
    ''' <summary>
    ''' Two separate bits (1, 2), so both Angleichen settings can be requested together (3).
    ''' </summary>
    Public Const kiAngleichenEinstFlgStd As Short = &H2S

    'FW-Flagwerte
    Public Const kiFwKeinFalzwechsel As Short = 0
    ''' <summary>
    ''' The FW values run 0 to 2. kiFwKeinFalzwechsel is 0, so a zero-initialised flag reads as
    ''' "kein Falzwechsel".
    ''' </summary>
    Public Const kiFwFalzwechsel As Short = 1
    Public Const kiFwUngueltigerFalzwechsel As Short = 2

End Module
