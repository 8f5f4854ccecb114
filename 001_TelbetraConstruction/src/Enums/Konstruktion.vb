''' <summary>
''' Aufzählungen und Konstantenklassen des Konstruktionskerns (Wurzelnamensraum), so wie die
''' Module sie ansprechen.
''' </summary>

''' <summary>
''' Fehlerart als Zeichencode von xtFehler().sKz (Erfz28). Die Bits 64 und 128 sind Markierungen
''' (Markierung.Loeschen_nach_Speichern, Suchbegriff) und gehören nicht zur Art.
''' </summary>
Public Enum Fehlerart As Integer
    Analyse = 1
    Direktmeldung = 2
    Datei = 4
    Hinweis = 32
    Wichtig = 63
    Mask = 63
End Enum

''' <summary>Markierungsbits in xtFehler().sKz.</summary>
Public Enum Markierung As Integer
    Loeschen_nach_Speichern = 64
End Enum

''' <summary>Bits von CSaftmerk.merkmal3.</summary>
Public Enum Markierung_csAftmerk_Merkmal3 As Integer
    KEIN_Dialog = 4
End Enum

''' <summary>Bedingungsbits von ALLG_FEHL_gesetzt / ALLG_FEHL_loeschen.</summary>
Public Enum Fehler_Bedingung As Integer
    KlAssenGruppe = 1
    KlAssenucntergruppe = 2
    IdNummer = 4
    Fehlernummer = 8
    Fehlercode = 16
End Enum

''' <summary>Untergruppe der Fehlerklasse für Glas (ALLG_FEHL_KlassNr_GLAS: 48 ESG/Float, 49 Verbund).</summary>
Public Enum Fehlerbereich As Integer
    Float = 8
    Verbundglas = 9
End Enum

Public Enum Fehlernummern As Integer
    Artikel_nicht_gefunden = 104
End Enum

''' <summary>xiProgramm: 1 Erfassen (Design), 2 Auswerten (Analyse).</summary>
Public Enum eProgDesign As Short
    Zeichnung = 1
    Auswertung = 2
End Enum

Public Enum eStatus As Short
    Noch_nicht_Berechnet = 0
End Enum

''' <summary>Indizes von BSfeldueb().fptr/gptr.</summary>
Public Enum Einbaulage As Short
    Stand = 1
End Enum

''' <summary>Index von SSKsprvar().iStdPtr: 1 Sprosse, 2 Zwischenstufe.</summary>
Public Enum SprossenStufe As Short
    Sprosse = 1
    Zwischen = 2
End Enum

''' <summary>Bits von BS1einl().kz.</summary>
Public Enum e_ElKz As Integer
    TP_unsichtbar = 8
    TP_Sprossen = 16
    TP_eingesetzt = 64
    TP_Verbund = 128
End Enum

''' <summary>Sitz der Sprosse (Verschiebung aus der Mittellinie).</summary>
Public Enum e_Sprosse As Short
    telbetra = 1
    Kaes = 2
    Skaes = 3
    ksaes = 4
    Saes = 5
End Enum

''' <summary>piWas / piWo von STDH_HoleFalzWert: 5 Falz; 3 Einlage, 4 feste Einlage.</summary>
Public Enum e_StDH As Short
    Falz = 5
    Std = 3
    Eigenschaft = 4
End Enum

Public Enum enuInOutWas As Short
    NONE = 0
End Enum

''' <summary>Bezugsart der Formelmodi (BSfmodus().iBezugsArt).</summary>
Public Enum enumFormelBezugsArt As Short
    fbaBlendrahmen = 1
    fbaBlendrahmenItem
    fbaBlendrahmenProfilItem
    fbaBlendrahmenProfilLage
    fbaFeld
    fbaFeldItem
    fbaFeldProfilItem
    fbaFeldProfilLage
    fbaFelder
    fbaGlas
    fbaGlaeser
    fbaSprosse
    fbaSprosseItem
    fbaGelenk
    fbaAnbau
    fbaAnbauFlächeItem
    fbaAnbauKasten
    fbaAnbauKastenItem
    fbaAnbauKastenPanzer
    fbaAnbauKastenJalousie
    fbaAnbauKastenJalousieItem
    fbaAnbauFliegengitter
    fbaAnbauFliegengitterItem
    fbaAnbauInnenrahmenstaenderItem
    fbaFuehrungsSchienenAuf
    fbaFuehrungsSchienenAufItem
    fbaFuehrungsSchienenZu
    fbaFuehrungsSchienenZuItem
    fbaVorhangStange
    fbaVorhangStangeItem
End Enum

''' <summary>BSfmodus().iMassLinie.</summary>
Public Enum enumMasslinieGesucht2 As Short
    mgg_Lichtmass = 1
End Enum

Public Enum ENUM_Abroll As Short
    kiRollAbroll = 1
    kiRollFlatter = 2
End Enum

''' <summary>Index in dAufd(0 To 2): Aufdopplung D und A.</summary>
Public Enum ENUM_Datum_Aufdopplung As Short
    Aufd_D = 1
    Aufd_A = 2
End Enum

Public Enum ENUM_EckvbArt As Short
    VbPF3 = 3
    VbPFA = 4
    VbPFB = 5
End Enum

''' <summary>Zweiter Index von iId(,).</summary>
Public Enum ENUM_IdenId As Short
    IdenId_identnr = 0
    IdenId_nr = 1
End Enum

Public Enum ENUM_PunkteRechteck As Short
    PR_Hoehe = 2
End Enum

Public Enum ENUM_QuerLeisten As Short
    Standard = 1
    Zusatz = 2
End Enum

Public Enum ENUM_Tuer_Bereich As Short
    TuerBereich_BreiteLinks = 1
    TuerBereich_BreiteRechts = 2
End Enum

Public Enum ENUM_Tuer_LeistenTyp As Short
    TuerLR_EckLRoben = 1
    TuerLR_EckLRunten = 2
End Enum

Public Enum ENUM_Tuer_RechtsMasse As Short
    TuerMasse_Li = 1
    TuerMasse_Re = 2
End Enum

Public Enum EFuellungsArt As Short
    BEIDSEITIG = 0
    INNEN = 1
    AUSSEN = 2
End Enum

Public Enum EMaterialArt As Short
    KUNST = 1
    ALUMINIUM = 2
End Enum

Public Enum EOeffnungsrichtung As Short
    NACHINNEN = 0
    NACHAUSSEN = 1
End Enum

Public Enum ETuerTyp As Short
    HT = 0
    STL = 1
    STR = 2
End Enum

''' <summary>Textschlüssel der Uf-Wert-Meldungen (FremdTexte, erf10ag.5).</summary>
Public NotInheritable Class CConst
    Public Const TEXTMELDUNGUFWERTKOMBIIADRAHMENFIB As String = "TEXTMELDUNGUFWERTKOMBIIADRAHMENFIB"
    Public Const TEXTMELDUNGUFWERTKOMBIIADRAHMENFLG As String = "TEXTMELDUNGUFWERTKOMBIIADRAHMENFLG"
    Public Const TEXTMELDUNGUFWERTKOMBIIADDOPPELRAHMENFIB As String = "TEXTMELDUNGUFWERTKOMBIIADDOPPELRAHMENFIB"
    Public Const TEXTMELDUNGUFWERTKOMBIIADDOPPELRAHMENFLG As String = "TEXTMELDUNGUFWERTKOMBIIADDOPPELRAHMENFLG"
    Public Const TEXTMELDUNGUFWERTKOMBIIAKASSETTENDOPPELRAHMEN As String = "TEXTMELDUNGUFWERTKOMBIIAKASSETTENDOPPELRAHMEN"
    Public Const TEXTMELDUNGUFWERTKOMBIIAPAKETFIB As String = "TEXTMELDUNGUFWERTKOMBIIAPAKETFIB"
    Public Const TEXTMELDUNGUFWERTKOMBIIAPAKETFLG As String = "TEXTMELDUNGUFWERTKOMBIIAPAKETFLG"
    Public Const TEXTMELDUNGUFWERTKOMBIIAPAKETRIEGELFIBFLG As String = "TEXTMELDUNGUFWERTKOMBIIAPAKETRIEGELFIBFLG"
    Public Const TEXTMELDUNGUFWERTKOMBIIAPERFORIERSPROSSE As String = "TEXTMELDUNGUFWERTKOMBIIAPERFORIERSPROSSE"
    Public Const TEXTMELDUNGUFWERTKOMBIIAPERFORIERTRENNCLIPS As String = "TEXTMELDUNGUFWERTKOMBIIAPERFORIERTRENNCLIPS"
    Public Const TEXTMELDUNGUFWERTKOMBIIASTULPFLG As String = "TEXTMELDUNGUFWERTKOMBIIASTULPFLG"

    Private Sub New()
    End Sub
End Class

''' <summary>Ja/Nein-Byte der Stammdaten (0 Nein, 1 Ja).</summary>
Public Enum No0Ja1 As Byte
    No = 0
    Ja = 1
End Enum
