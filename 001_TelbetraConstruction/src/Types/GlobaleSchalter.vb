' Holds program-wide switches as a flat set of Boolean flags and Short values that other code
' reads and writes directly. Apart from one property that passes a private field through, the only
' logic is the copy made by Clone. Clone builds a new instance with an object initializer. The
' constructor's defaults are applied first (for example, the drawing-window flags in the K3Tec
' region start as True), and each listed member is then overwritten with the source's value. Every
' member is a Short or Boolean value, so the copy shares no state with its source: changing a
' switch on one instance leaves the other untouched. Members not named in the initializer keep
' their declared defaults in the clone.
Imports Telbetra.Framework.ApplicationServices

Namespace Types
    ''' <summary>
    ''' The class cannot be inherited, so the New GlobaleSchalter built in Clone always has the same
    ''' runtime type as the source, and no derived-class state can be dropped by the copy.
    ''' </summary>
    Public NotInheritable Class GlobaleSchalter
        Implements ISimpleCloneable(Of GlobaleSchalter)

        ' Globale Schalter.
        Public Property iStartIndex() As Short ' Start-Parameter.
        Public Property iStartAnbaute() As Short ' Start-Parameter.
        ''' <summary>
        ''' Each auto-implemented Boolean starts as False on a new instance. None of these
        ''' properties raises a change notification, so code that reads a switch sees a new value
        ''' only when it reads it again.
        ''' </summary>
        Public Property bLoggen() As Boolean ' Daten werden im ServiceFile aufgezeichnnet.
        Public Property bServiceCopy() As Boolean ' Copy *.tst nach Temp.
        Public Property bTempVergleich() As Boolean ' Funktion Temp - Vergleich, die PC-Datei ist geladen.
        Public Property bPositionGespeichert() As Boolean ' Siehe bSchalterInitialisieren.
        Public Property bBenutzerdatenDa() As Boolean ' Siehe bSchalterInitialisieren.
        Public Property bKeineMeldung() As Boolean ' Keine MsgBox in frmWarning ausgeben.
        Public Property bComboKoppelnNichtAktiv() As Boolean ' Siehe FormKoppelungen. 
        Public Property bComboFluegelNichtAktiv() As Boolean ' Siehe FormFluegel.
        Public Property bComboRahmenNichtAktiv() As Boolean ' Siehe FormRahmen.
        Public Property bBemCheckAus() As Boolean ' Siehe frmNachrichtScreen.
        Public Property bKeinTabEnter() As Boolean ' Siehe frmEingabe.
        Public Property bWindows2000() As Boolean ' Siehe subConstructionInitialisieren und main.vb
        Public Property bKlickbereich() As Boolean ' Eingabebereich beim MouseMove aktivieren.
        Public Property bInF1Bild() As Boolean ' cKontroll... IncraTec.
        Public Property bInF1Liste() As Boolean ' cKontroll... IncraTec.
        Public Property bProgrammStart() As Boolean ' cKontroll... IncraTec.
        Public Property bKeinFehlerBeiStatus4() As Boolean ' cKontroll... IncraTec.
        Public Property bBildBohneAufd() As Boolean ' cKontrolle_Dop_Leit_DMOperations_IncraTec.
        Public Property bDirektAusBemassung() As Boolean ' cKontrolle_Dop_Leit_DMOperations_IncraTec.
        Public Property bQuitAusBemassung() As Boolean ' cKontrolle_Dop_Leit_DMOperations_IncraTec.
        Public Property bModulAuswerten() As Boolean ' Position beim frmEingabe.Eintragen.
        Public Property bGotFokusKanteEinfg() As Boolean ' frmKanteInnenUndAussen ist GotFocus.
        Public Property bSprossenEingabe() As Boolean
        Public Property bSprossenEingabeFehler() As Boolean
        Public Property bEditMarkieren() As Boolean ' Markieren des Formularinhaltes.
        Public Property bVerbund() As Boolean ' Aktuelle Konstruktionen mit Verbund.
        Public Property bProfileMitFuellung() As Boolean ' Sind in der Konstruktion gefuellte Profile, dann True.
        Public Property bLupe() As Boolean ' Lupe eingeschaltet.
        ''' <summary>
        ''' Both pointers are plain Short values. Nothing in this class checks them against the size
        ''' of the data they point into, so any range check has to happen where they are set or
        ''' used.
        ''' </summary>
        Public Property iPtrKasten() As Short ' Zeiger fuer Kastenprofil in der Datei AE_MO*.dat
        Public Property iPtrPanzerSystem() As Short ' Zeiger fuer Panzersystem in der Datei AE_MO*.dat
        Public Property bStartSendeShiftTab() As Boolean
        Public Property bGefuellteProfile() As Boolean ' Ausnahme beim Turbo Master.
        Public Property bExitOhneSpeichern() As Boolean ' Programm wird ohne Speichern beendet.
        Public Property bKeinPaint() As Boolean
        Public Property bKeinSavePCOPY() As Boolean
        Public Property bKeineKurzHilfe() As Boolean ' Rolladenabzug.
        Public Property bPruefeUbound() As Boolean ' Array-Abfrage wegen Pos.SNr > Ubound(otBestellung).
        Public Property bWechselProfil() As Boolean ' Falzluft berechnen.
        Public Property bAussenansichtSpeichern() As Boolean
        Public Property bAussenansichtAlt() As Boolean
        Public Property bIdentKreiseLassen() As Boolean ' Siehe Kreisbogen.
        Public Property bKorbbogenBerechnung() As Boolean ' Siehe Kreisbogen.
        Public Property bProgrammAenderung() As Boolean ' Siehe enumMeldung.
        Public Property bUmrissFibZeichnen() As Boolean ' Siehe frmPreview.
        Public Property bLoeschenSprosse() As Boolean ' Siehe frmEingabe und frmPreview.
        Public Property bAuswertungBereitsDa() As Boolean ' Auswertung bereits vorhanden.
        ''' <summary>
        ''' This flag is not assigned in Clone's initializer list, so a clone holds False here
        ''' whatever the source contains.
        ''' </summary>
        Public Property b3DAuswertungBereitsDa() As Boolean
        Public Property bKeinQuit() As Boolean ' Siehe Spr_Demontage.
        Public Property bKommeAusQueryUnload() As Boolean ' Siehe QueryUnload in den Formularen.
        Public Property bClsMitHinterGrund2() As Boolean ' Siehe frmPosAuswahlLeer.
        Public Property bNachrichtDoppelt() As Boolean ' Siehe PosJahrleiter.
        Public Property bNachrichtInBerechnung() As Boolean ' Siehe PosJahrleiter.
        Public Property bFehlerAnschlussBldEinl() As Boolean ' Siehe Preview.pctOnMouseDown.
        Public Property iFeldNrAnschlussBldEinl() As Short ' Siehe Preview.pctOnMouseDown.
        Public Property bBearbeitenBldEinleger() As Boolean
        Public Property bFeldZoomGlaslicht() As Boolean ' Feldbreite des Glaslichts veraendern.
        ''' <summary>
        ''' Like the other Short members, this starts at 0 until something sets it. The class does
        ''' not validate it as an index.
        ''' </summary>
        Public Property iIdxMaterial() As Short ' Start Material aus Registry.
        Public Property bSpiegeln() As Boolean ' Siehe Preview und Draw.
        Public Property bSpiegelnSprossen() As Boolean ' Siehe Preview und Draw.
        Public Property bStatusDateiEnablen() As Boolean ' Siehe Bestelldaten.
        Public Property bGFPausgabe() As Boolean
        ''' <summary>
        ''' The explicit False matches the value a Boolean would get anyway. Clone overwrites it
        ''' with the source's value.
        ''' </summary>
        Public Property bGFP_Fuer_K3Tec() As Boolean = False
        Public Property bLgAufdEvMitZugabe() As Boolean
        Public Property bNurFibFelder() As Boolean
        Public Property bFehlerVarianteHolz() As Boolean
        Public Property bFehlerBerechnungVar() As Boolean
        Public Property bF4AutomBeiKoppeln() As Boolean
        Public Property bMeldungFuerAuswertung() As Boolean
        Public Property bBerechnungAufdopplungOk() As Boolean
        Public Property bGespiegeltePosition() As Boolean
        Public Property bLuftAusPosGrd() As Boolean
        Public Property bMontagemassAusPosGrd() As Boolean
        Public Property bETypFaehigBenutzer() As Boolean
        Public Property bCadAuswertung() As Boolean
        Public Property bFormErfassungGeladen() As Boolean
        Public Property bVerwerfenUndOptBes() As Boolean
        Public Property bSpeichernVorCAD() As Boolean
        Public Property iMeldungNrAusgeben() As Short
        Public Property bGesamtMassOhneAufd() As Boolean
        Public Property bLuftAusGrdSpiegeln() As Boolean
        Public Property bGleicheKopplungU() As Boolean
        Public Property bDirektInSprossen() As Boolean
        Public Property iLetzterAufrufCadECtrl() As Short
        Public Property iAnzeigeFehler() As Short
        Public Property bEscInTuerKonfigurator() As Boolean
        Public Property bAEIRdurchgehend() As Boolean
        Public Property bAnsichtAlsVonAussenErfasst() As Boolean
        Public Property bWarInFuellung() As Boolean

#Region "K3Tec-Zeichnungsfenster anzeigen"
        ''' <summary>
        ''' Every flag in this region is initialised to True, so a freshly created instance enables
        ''' all ten drawing windows. Clone copies all ten, so a clone keeps any window the source
        ''' has switched off instead of resetting it to True.
        ''' </summary>
        Public Property bK3Tec_Uebersichtszeichnungsfenster() As Boolean = True
        Public Property bK3Tec_Entwurfszeichnungsfenster() As Boolean = True

        Public Property bK3Tec_Bemassungszeichnungsfenster() As Boolean = True
        Public Property bK3Tec_Beschlagszeichnungsfenster() As Boolean = True

        Public Property bK3Tec_Fluegelzeichnungsfenster() As Boolean = True
        Public Property bK3Tec_Rahmenzeichnungsfenster() As Boolean = True
        Public Property bK3Tec_Sprossenzeichnungsfenster() As Boolean = True
        Public Property bK3Tec_Fuellungszeichnungsfenster() As Boolean = True
        Public Property bK3Tec_Rolladenzeichnungsfenster() As Boolean = True
        Public Property bK3Tec_Konstruktionsbezugzeichnungsfenster() As Boolean = True

#End Region
        ''' <summary>
        ''' Backing field for bUebersichtCADAuswertung. Clone assigns this field directly in its
        ''' initializer, which is allowed because that code runs inside the same class. Since the
        ''' getter and setter do nothing but read and write the field, this has the same effect as
        ''' going through the property.
        ''' </summary>
        Private m_bUebersichtCADAuswertung As Boolean = False
        ''' <summary>
        ''' The setter has no validation and no side effects, so any Boolean can be written at any
        ''' time and is returned unchanged by the getter.
        ''' </summary>
        Public Property bUebersichtCADAuswertung() As Boolean
            Get
                Return m_bUebersichtCADAuswertung
            End Get
            Set(value As Boolean)
                m_bUebersichtCADAuswertung = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False on a new instance and is copied by Clone, so a clone carries the
        ''' source's current value.
        ''' </summary>
        Public Property bCADAuswertungUpdateExisting() As Boolean = False

        ''' <summary>
        ''' The initializer runs after the constructor has applied the declared defaults, then
        ''' assigns each listed member from the current instance. Each assignment targets a
        ''' different member, so the order of the list does not matter. Example: if the source has
        ''' bK3Tec_Rahmenzeichnungsfenster = False, the new object first gets True from the
        ''' declaration and then False from this list, so the clone reports False. Any property
        ''' added to the class must also be added here, or clones will fall back to its declared
        ''' default.
        ''' </summary>
        Public Function Clone() As GlobaleSchalter Implements ISimpleCloneable(Of GlobaleSchalter).Clone
            Return New GlobaleSchalter With {
                    .iStartIndex = iStartIndex,
                    .iStartAnbaute = iStartAnbaute,
                    .bLoggen = bLoggen,
                    .bServiceCopy = bServiceCopy,
                    .bTempVergleich = bTempVergleich,
                    .bPositionGespeichert = bPositionGespeichert,
                    .bBenutzerdatenDa = bBenutzerdatenDa,
                    .bKeineMeldung = bKeineMeldung,
                    .bComboKoppelnNichtAktiv = bComboKoppelnNichtAktiv,
                    .bComboFluegelNichtAktiv = bComboFluegelNichtAktiv,
                    .bComboRahmenNichtAktiv = bComboRahmenNichtAktiv,
                    .bBemCheckAus = bBemCheckAus,
                    .bKeinTabEnter = bKeinTabEnter,
                    .bWindows2000 = bWindows2000,
                    .bKlickbereich = bKlickbereich,
                    .bInF1Bild = bInF1Bild,
                    .bInF1Liste = bInF1Liste,
                    .bProgrammStart = bProgrammStart,
                    .bKeinFehlerBeiStatus4 = bKeinFehlerBeiStatus4,
                    .bBildBohneAufd = bBildBohneAufd,
                    .bDirektAusBemassung = bDirektAusBemassung,
                    .bQuitAusBemassung = bQuitAusBemassung,
                    .bModulAuswerten = bModulAuswerten,
                    .bGotFokusKanteEinfg = bGotFokusKanteEinfg,
                    .bSprossenEingabe = bSprossenEingabe,
                    .bSprossenEingabeFehler = bSprossenEingabeFehler,
                    .bEditMarkieren = bEditMarkieren,
                    .bVerbund = bVerbund,
                    .bProfileMitFuellung = bProfileMitFuellung,
                    .bLupe = bLupe,
                    .iPtrKasten = iPtrKasten,
                    .iPtrPanzerSystem = iPtrPanzerSystem,
                    .bStartSendeShiftTab = bStartSendeShiftTab,
                    .bGefuellteProfile = bGefuellteProfile,
                    .bExitOhneSpeichern = bExitOhneSpeichern,
                    .bKeinPaint = bKeinPaint,
                    .bKeinSavePCOPY = bKeinSavePCOPY,
                    .bKeineKurzHilfe = bKeineKurzHilfe,
                    .bPruefeUbound = bPruefeUbound,
                    .bWechselProfil = bWechselProfil,
                    .bAussenansichtSpeichern = bAussenansichtSpeichern,
                    .bAussenansichtAlt = bAussenansichtAlt,
                    .bIdentKreiseLassen = bIdentKreiseLassen,
                    .bKorbbogenBerechnung = bKorbbogenBerechnung,
                    .bProgrammAenderung = bProgrammAenderung,
                    .bUmrissFibZeichnen = bUmrissFibZeichnen,
                    .bLoeschenSprosse = bLoeschenSprosse,
                    .bAuswertungBereitsDa = bAuswertungBereitsDa,
                    .bKeinQuit = bKeinQuit,
                    .bKommeAusQueryUnload = bKommeAusQueryUnload,
                    .bClsMitHinterGrund2 = bClsMitHinterGrund2,
                    .bNachrichtDoppelt = bNachrichtDoppelt,
                    .bNachrichtInBerechnung = bNachrichtInBerechnung,
                    .bFehlerAnschlussBldEinl = bFehlerAnschlussBldEinl,
                    .iFeldNrAnschlussBldEinl = iFeldNrAnschlussBldEinl,
                    .bBearbeitenBldEinleger = bBearbeitenBldEinleger,
                    .bFeldZoomGlaslicht = bFeldZoomGlaslicht,
                    .iIdxMaterial = iIdxMaterial,
                    .bSpiegeln = bSpiegeln,
                    .bSpiegelnSprossen = bSpiegelnSprossen,
                    .bStatusDateiEnablen = bStatusDateiEnablen,
                    .bGFPausgabe = bGFPausgabe,
                    .bGFP_Fuer_K3Tec = bGFP_Fuer_K3Tec,
                    .bLgAufdEvMitZugabe = bLgAufdEvMitZugabe,
                    .bNurFibFelder = bNurFibFelder,
                    .bFehlerVarianteHolz = bFehlerVarianteHolz,
                    .bFehlerBerechnungVar = bFehlerBerechnungVar,
                    .bF4AutomBeiKoppeln = bF4AutomBeiKoppeln,
                    .bMeldungFuerAuswertung = bMeldungFuerAuswertung,
                    .bBerechnungAufdopplungOk = bBerechnungAufdopplungOk,
                    .bGespiegeltePosition = bGespiegeltePosition,
                    .bLuftAusPosGrd = bLuftAusPosGrd,
                    .bMontagemassAusPosGrd = bMontagemassAusPosGrd,
                    .bETypFaehigBenutzer = bETypFaehigBenutzer,
                    .bCadAuswertung = bCadAuswertung,
                    .bFormErfassungGeladen = bFormErfassungGeladen,
                    .bVerwerfenUndOptBes = bVerwerfenUndOptBes,
                    .bSpeichernVorCAD = bSpeichernVorCAD,
                    .iMeldungNrAusgeben = iMeldungNrAusgeben,
                    .bGesamtMassOhneAufd = bGesamtMassOhneAufd,
                    .bLuftAusGrdSpiegeln = bLuftAusGrdSpiegeln,
                    .bGleicheKopplungU = bGleicheKopplungU,
                    .bDirektInSprossen = bDirektInSprossen,
                    .iLetzterAufrufCadECtrl = iLetzterAufrufCadECtrl,
                    .iAnzeigeFehler = iAnzeigeFehler,
                    .bEscInTuerKonfigurator = bEscInTuerKonfigurator,
                    .bAEIRdurchgehend = bAEIRdurchgehend,
                    .bAnsichtAlsVonAussenErfasst = bAnsichtAlsVonAussenErfasst,
                    .bWarInFuellung = bWarInFuellung,
                    .bK3Tec_Bemassungszeichnungsfenster = bK3Tec_Bemassungszeichnungsfenster,
                    .bK3Tec_Beschlagszeichnungsfenster = bK3Tec_Beschlagszeichnungsfenster,
                    .bK3Tec_Entwurfszeichnungsfenster = bK3Tec_Entwurfszeichnungsfenster,
                    .bK3Tec_Fluegelzeichnungsfenster = bK3Tec_Fluegelzeichnungsfenster,
                    .bK3Tec_Fuellungszeichnungsfenster = bK3Tec_Fuellungszeichnungsfenster,
                    .bK3Tec_Konstruktionsbezugzeichnungsfenster = bK3Tec_Konstruktionsbezugzeichnungsfenster,
                    .bK3Tec_Rahmenzeichnungsfenster = bK3Tec_Rahmenzeichnungsfenster,
                    .bK3Tec_Rolladenzeichnungsfenster = bK3Tec_Rolladenzeichnungsfenster,
                    .bK3Tec_Sprossenzeichnungsfenster = bK3Tec_Sprossenzeichnungsfenster,
                    .bK3Tec_Uebersichtszeichnungsfenster = bK3Tec_Uebersichtszeichnungsfenster,
                    .m_bUebersichtCADAuswertung = m_bUebersichtCADAuswertung,
                    .bCADAuswertungUpdateExisting = bCADAuswertungUpdateExisting
            }
        End Function

        ''' <summary>
        ''' Declared after Clone and not assigned in its initializer list, so every clone has False
        ''' here regardless of the source's value.
        ''' </summary>
        Public Property bMainWindowOpenForDrawingOnly() As Boolean = False
    End Class

End Namespace
