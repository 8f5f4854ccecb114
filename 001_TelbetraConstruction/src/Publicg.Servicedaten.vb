Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports Telbetra.Construction.Types

Partial Public Module Publicg
	
	''' <summary>
	''' Counts typed Short hold at most 32767. With default overflow checking, going past that
	''' throws OverflowException instead of wrapping.
	''' </summary>
	Public giAnzService As Short                                                     'Anzahl der aktiven Services

	Public glAbbruchFehler As Integer		                                        '<- wenn -2 (SER_ABBRUCH) gesetzt, war Benutzer aktiv (Untermenü, das per Escape beendet wurde
	Public gbPreistabellenKalkulation As Boolean                                     'Öffnungsweise: Preiskalkulation

	Public giRasterAbstand As Short                                                  'Zur Auswahl stehende Rasterweiten
	Public giRasterAbstandNeu As Short                                               'Bei Rasterweitenwahl zwischengespeicherte Rasterweite
	Public geUmrRaster As Single                                                     'Umrechnung mm in Rasterweite

	Public giStatusMain As Short                                                     'Kernelstatus
	Public glAnzErrDat As Integer                                                    'Anzahl (neu) aufgezeichneter Fehlermeldungen
	Public giAnz56 As Short                                                          'Anzahl der Typen 5, 6
	''' <summary>
	''' Arrays declared without bounds stay Nothing until ReDim. Reading Length or an element before
	''' then throws NullReferenceException. Counts such as giAnz56 are separate fields and are not
	''' changed by ReDim, so keep them in step by hand.
	''' </summary>
	Public gtSprFarben56() As SprFarben56                                            'Sprossen-Bestueckungs-Infostrukturen
	Public giAnz6 As Short                                                           'Anzahl der Typen 6
	Public gtSpr6() As SprTyp6
	Public gbFlgSysAusTyp As Boolean                                                 'Wurde bei Typuebertragung ein System uebergeben

	Public giCacheIdx As Short                                                       'Index in Listenelement des Cache 3 (Service 11)
	
	Public gbBeenden As Boolean		                                                '-> Programm-Ende befohlen

	Public gbStarteAnwendung As Boolean                                              '-> Initialisierung, erste 3D-Einblendung

	Public gbKommeAusErfassung As Boolean                                            'Eigenständige Auswertung, keine Weitergabe der Werte in Servicebereich (nur Einzelaufruf der Auswertung, nicht aus Erfassung heraus)

	Public gbArtikelAuswertung As Boolean
	Public gbFertigungsAuftrag As Boolean
    
	Public glAufrufHandle As Integer                                                 '<- globaler HWND-Wert vom Aufrufer
	Public glTerminateMsg As Integer
    
	' Gewichtsberechnung / Weissgewichts-Zuschläge
	Public giGewBed As Short
	Public gtGewBed() As GewichtBedingungsZeile                                      'Gewichtsberechnung - Bedingungen und Anweisungen für gewb-File
	Public giGewKbez As Short
	Public gsGewKbez() As String                                                     'Bezeichnungen lt. gewb-File

	''' <summary>
	''' This is Nothing until a stream is opened. Assigning a new stream does not close the old one,
	''' so close the old stream first or its file handle stays held.
	''' </summary>
	Public ghTextFile As FileStream
	Public gyInOutPuffer() As Byte
	Public glInOutStringList() As String
	
    '+++++++++++++++++++++++ Service 9 Datenübernahme +++++++++++++++++++++

	' Service 9 SexternD,V7.4
	Public giAnzServ As Short		 	                                        ' Anzahl serviceteilnehmender Teilsysteme
	''' <summary>
	''' Service 9 keeps two independent sets, this one for SexternD and the F1 set below. The
	''' counters and arrays of one set are never filled from the other.
	''' </summary>
	Public glAnzParaServ As Integer                                                  ' Anzahl der Parameterübergaben
	Public glAnzDataServ As Integer                                                  ' Anzahl der Bytes in der Datenübergabe
	Public gtVerwServ() As ServiceVerwaltung
	Public gsParaServ() As String
	Public gyDataServ() As Byte

	'Service 9 SexternF1 (ab V8.4)
	Public giAnzServF1 As Short		                                                    ' Anzahl serviceteilnehmender Teilsysteme
	Public glAnzParaServF1 As Integer                                                  ' Anzahl der Parameterübergaben
	''' <summary>
	''' Only the F1 set carries flags, and this count belongs to gsFlgServF1.
	''' </summary>
	Public glAnzFlgServF1 As Integer
	Public glAnzDataServF1 As Integer                                                   ' Anzahl der Bytes in der Datenübergabe
	Public gtVerwServF1() As ServiceVerwaltungF1
	Public gsParaServF1() As String
	Public gsFlgServF1() As String
	Public gyDataServF1() As Byte

    '---------------------------- Service 8 V8.2->8.1 -> Service 14 in V8.2

	' 8.2.a) Gemeinsame Infos:
	'  Key übernimmt die Belegung der Kenner, die bisher in "TMain.KNr" standen. Alle Belegkeys sind damit bekannt.
	'  "CnH" steht für "CodeNummer oder HandleUIP" und nimmt nur für SKOs eine Handlenummer auf.
	Public glMaxBelegLg As Integer
	''' <summary>
	''' Key and info counts are Short, while the buffer length above is Integer. The key, info and
	''' byte arrays are Nothing until dimensioned.
	''' </summary>
	Public giAnzBelegKey As Short
	Public giAnzBelegInfo As Short
	Public gtBelegKeys() As BinBelegKeys
	Public gtBelegInfo() As BinBelegInfo
	Public gyBeleg() As Byte
	Public giAnzBelegKS As Short
	Public gtBelegKS() As SKOtyp1

	''' <summary>
	''' Module Booleans start False, so each of these flags stays off until something sets it.
	''' </summary>
	Public gbAllgstatGelesen As Boolean		                                ' je FM gibt es lt. #7412 nur einen Datensatz "Allgemeine Profile"
	Public gbCadProfilDrehen As Boolean                                              'Daten aus dem allgstat (Drehung und Draufsicht) in gemeinsamer Nutzung des Würfel-Headers
	Public gbCadZprofil As Boolean                                                   'Ist in diesem System die Güteklasse für Zweite Füllung aktiv

	Public gbCadInnenLO As Boolean                                                   'Sind innenliegende Dichtungen möglich?
	
	Public gbBGrpFaehig As Boolean		                                            'Auf gemeinsamen Nenner zurückführbar - für Ausgabe Typ 13 Info 37

    Public gbVerstKatTexteDa As Boolean                                              'Ist Textdatei verstkat.txt bereits da?

	Public gbVermBasisAufdChanged As Boolean

    Public geFensterBreite As Single                                                 'Steuerung der Fenstergröße/-lage
	Public geFensterHoehe As Single
	
	Public gtDiAa() As DatenImAuftragAendern = {New DatenImAuftragAendern()}
    
	Public gtZaehlerErfHC() As ErfHolzCacheZaehler
	Public gtZusSystemHC() As HolzCacheZusSystem
	Public gtZusProfHC() As HolzCacheZusProfil

	''' <summary>
	''' This counter is also Short, so counting past 32767 throws OverflowException.
	''' </summary>
	Public giLfdNrStck As Short                                                      'Werte-Übernahme für Stücklisten (Zählervariable)

	''' <summary>
	''' None of the VST arrays has elements until ReDim, so check them for Nothing before indexing.
	''' </summary>
	Public VSTanlfeld() As VstAnliegendeFelder
	Public VSTanlglas() As VstAnliegendeScheiben
	Public VSTdoIx() As VstListe
	Public VSTprofIx() As VstProfilZuordnung
	Public VSTdoIy() As VstListe
	Public VSTprofIy() As VstProfilZuordnung
	Public VSTgenerell() As VstListe 'VstGenerell
	Public VSTprofile() As VstBerechnung 'VstDatenprofil

	'#2464
	Public gbMitDarstellung As Boolean 'Global ein Flag "mit Darstellung" setzen

	'#2833 Alle Fehler in Ersatzgrafik darstellen
	Public gbKeinSatzInErrorDatei As Boolean '#2833 Schalter geht an Basics.MultiErrorfileAusgabe weiter

	Public gbIstFolgePosition As Boolean '#3392 Folgeposition öffnen

    '#4048 Neues Flag für Service Servicebindungen gemäß #4049
	Public gbBinaryTransferIfPossible As Boolean '#4048 Übertragung binär, wenn möglich
	Public gbKkiKkoServiceWithoutFiles As Boolean '#4048 Service für Übertragung KKI und KKO vorhanden?

End Module

'TS 1193
Partial Public Module Publicg
    ''' <summary>
    ''' This one is Integer, unlike the Short counters, so it runs up to 2147483647 before
    ''' overflowing.
    ''' </summary>
    Public giLfdNrUFP As Integer 'Laufende Nummer eines Unterfertigungspunkts
End Module

'nur aluminium s. TS 1472
Partial Public Module Publicg
	Public gbNurAluVonHolzAluAusgeben As Boolean 'Flag nur anzeigen, ob nur aluminium aktiv ist
End Module

'TS 2284
Partial Public Module Publicg
	Public geVschNurAvonUX As Single 'Vergangenes Vorschaltmaß UX von Userfeld, wenn Axin -> Holz importiert wird
	Public geVschNurAvonUY As Single 'Vergangenes Vorschaltmaß UY von Userfeld, wenn Axin -> Holz importiert wird
End Module

' TS 2125
' J-1644 .net
Partial Public Module Publicg
	Public gbAlteStammdatenAufdopplungen As Boolean ' Flag, ob globale Stammdaten für Aufdopplung von einer anderen Variante übernehmen kann
End Module
