Option Explicit On
Option Strict On
Option Infer Off


Partial Public Module Publicg

	''' <summary>
	''' Every member of this module is one program-wide instance reachable without qualification.
	''' The New objects are created once, when the module is first used, and all callers share them.
	''' </summary>
	Public gtBenutzer As New Telbetra.Construction.Types.BenutzerDaten
	Public gtDarstPar As New Telbetra.Construction.Types.DarstellungsParameter
	''' <summary>
	''' Seven slots, indices 0 to 6, all starting as String.Empty. Reading a text that was never
	''' loaded gives an empty string, not Nothing.
	''' </summary>
	Public gsFehlerTexte() As String = _
					{String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}													'< Fehler-Meldungs-Texte

	''' <summary>
	''' Six slots, indices 0 to 5, each starting as String.Empty.
	''' </summary>
	Public gsTooltipKurztext() As String = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}					'< Kurztext für Tooltip (absichtlich, kein Array mit "neu Wert" verwenden)
	Public gsAusfTextDichtungAus65 As String = String.Empty											'< Als Text übernommenen Dichtungstext aus V6.5
	Public gbProgramClosed As Boolean = False															'< Global auf TRUE wenn Kernel geschlossen wurde (f. Redirection)
	Public gtSchalter As New Telbetra.Construction.Types.GlobaleSchalter																	'< Globale Schalter
	Public geUmrRasterAbsolut As Single = 1.0F                                        'TS 1203

	Public gtCSaftmerk As New Telbetra.Construction.Types.auftragsmerkmale															'Merkmale zur Position
	Public gtKlick As New Telbetra.Construction.Types.echtkoord																			'Klickpunkt für Darstellung einer Position
	Public gtGesamtOhneAufd As New Telbetra.Construction.Types.echtkoord																	'Absolute Außenmaße ohne Aufdopplung
	Public gtSpezDat As New Telbetra.Construction.Types.SpezielleDaten																		'spezielle, nicht aufzuzeichnende Auftragsdaten

	Public gtDaten67 As New Telbetra.Construction.Types.DatenV66_V7																		'Typausgabe mit gesamter Info-Bandbreite Neu ab V6.6

	''' <summary>
	''' A bound of 4 gives five slots, indices 0 to 4, all starting at 0.
	''' </summary>
	Public glCacheNrEzTyp(4) As Integer 			                                    'Verwaltung Cache-Nr. Objekte (ez-Typ statt Zaehler s. 3610)

	Public gtVerglGrdDat As New Telbetra.Construction.Types.VergleichsGrunddaten


	Public gbAuswertungAusErfassungDirectCall As Boolean = False                      '#3837
	Public gb3DAuswertung As Boolean = False                                         ' #TS-3950

	Public gsBearbeiter As String = String.Empty                                     '< Bearbeiter-Name
	Public gsReceiver As String = String.Empty                                       '< Name des Empfängers der Nachricht
	Public gsSender As String = String.Empty                                         '< Name des Senders der Nachricht
	Public gsProcessGroup As String = String.Empty                                   '< Aktuelle Process-Group des Benutzers
	Public gsLangKey As String = String.Empty                                        '< Key für die verwendete Sprache
	Public gsGuiKey As String = String.Empty                                         '< Key für die verwendete GUI Sprache
	Public gtInOutStatus As New Telbetra.Construction.Types.TextInputAPI                'Status der Datenübernahme des Service 3

	Public gtAeIr As New Telbetra.Construction.Types.AussenEckigInnenRund                                                 'Datensatz: Typen 29, 30
	Public gtAllgstat As New Telbetra.Construction.Types.AllgstatServiceDaten
	Public gtSonder As New Telbetra.Construction.Types.PrgInfoSonder

	''' <summary>
	''' A bound of 15 gives 16 flags, indices 0 to 15, all False at start.
	''' </summary>
	Public gbTempOpen(15) As Boolean                                                  'Verwaltung der Aktivitäten für die Phase

	Public gsVerstKatBeschlag() As String = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}		                                     'Kategorie-Texte laden
	Public gsFehlerService() As String = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}                                      'Fehlertexte laden

	''' <summary>
	''' A bound of 8 gives nine flags, indices 0 to 8, all False at start.
	''' </summary>
	Public gbServiceAktiv(8) As Boolean                                    'Service x aktiv?

	' Vordefinierte Strings für Bereich, Lage in Listen, Optionen
	Public gsDetailBereich(3) As String                               'Text für Bereich
	''' <summary>
	''' These arrays have bounds but no initializer, so each element is Nothing, not String.Empty,
	''' until assigned. That gives four slots for Bereich and three here.
	''' </summary>
	Public gsDetailLage(2) As String                                  'Text für Lage

	Public VSTz As New Telbetra.Construction.Types.VstZaehler                                'Zähler
	''' <summary>
	''' Seven texts, indices 0 to 6, each Nothing until filled.
	''' </summary>
	Public VSTStatusTexte(6) As String								   'Texte im Statusbalken

	Public gbAllowViewAsFromOutside As Boolean = True    'Anwender darf einstellen, mit welcher Außenseitigkeit eine Pos "Von Innen" angezeigt wird
	Public gbViewAsFromOutsideCommandAlwaysVisible As Boolean = False
	Public giViewAsFromOutsideGlobal As Integer = -1
	Public giViewAsFromOutsideGlobalForOldPositions As Integer = -1                   'Für ältere Positionen, davor
	Public gbDontCreateQUSInAnalysis As Boolean = False                         ' #4027

	Public gbSKO_Vollblatt_Platzhalter_Erzeugen As Boolean = True                     'Randbedingung: Vollblatt wird nicht in die Kodezähler-Struktur übernommen,sondern als Platzhalter-Element (ungefähre Reihenfolge)

	''' <summary>
	''' A bound of 1 gives exactly two slots, 0 and 1, matching the one or two keys.
	''' </summary>
	Public gsFehlerSprossen(1) As String                                                  ' 1 oder 2 Fehlerkeys, je nach Version
	''' <summary>
	''' Fourteen slots here and eighteen below (bounds 13 and 17), all Nothing until filled.
	''' </summary>
	Public gsFertigbreitenProfilart(13) As String
	Public gsUfWertFehlerTexte(17) As String

End Module
