' Holds the program's shared working state as public fields of one module, so every routine reads
' and writes the same arrays, counters and flags without passing them as arguments. The module
' contains declarations and no logic. Arrays declared without bounds stay Nothing until other code
' ReDims them, while the counter objects, the fixed-size tables and the parameter list are built
' when the module is initialized. Many arrays sit beside a Short count or a counter object, but
' nothing here links the two, so code that resizes an array must update its count as well. Several
' groups come in pairs built from identical types (BS1/BS2, SSJ/SSF, the two block tables), so one
' routine can serve either set.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Public Module Public50

    ''' <summary>
    ''' VB upper bounds are inclusive, so this fixed table holds 11 × 11 × 3 = 363 Shorts, indexed
    ''' 0..10, 0..10 and 0..2. Unlike the unsized arrays it exists from module initialization and
    ''' can be indexed without a prior ReDim.
    ''' </summary>
    Public raster(10, 10, 2) As Short

    ''' <summary>
    ''' Counts are declared As Short throughout the module, so the largest value is 32767. With VB's
    ''' default overflow checking, incrementing past that throws OverflowException instead of
    ''' wrapping.
    ''' </summary>
    Public giAnzBerMass As Short
    Public gtBerMass() As BerechneteMasse

    ''' <summary>
    ''' The counter object is created when the module initializes, so its members can be read at
    ''' once. The SSH arrays below have no bounds and are Nothing until sized, so UBound on one
    ''' throws ArgumentNullException, and Length or For Each throws NullReferenceException.
    ''' </summary>
    Public SSHz As New THSzaehler

    ''' <summary>
    ''' A single count serves both string arrays below. Keeping the two arrays at the same upper
    ''' bound avoids an IndexOutOfRangeException when one index is used for both.
    ''' </summary>
    Public giAnzBed As Short
    Public gsBedingV() As String
    Public gsBedingN() As String

    ''' <summary>
    ''' ReDim without Preserve on these arrays discards their existing elements. ReDim Preserve
    ''' keeps them but reallocates, so a reference taken to the old array no longer sees later
    ''' changes.
    ''' </summary>
    Public SSHblds() As THSbldsystem
    Public SSHflgs() As THSflgsystem
    Public SSHvssys() As THSvorsatzrahmensystem
    Public SSHsprvar() As THSsprossenvariante
    ''' <summary>
    ''' SSHserflg and SSHservar share the element type THSseriealusystem, so records move between
    ''' them without conversion, and one search routine can work on either array.
    ''' </summary>
    Public SSHserflg() As THSseriealusystem
    Public SSHservar() As THSseriealusystem
    Public SSHeinls() As THSeinlsystem
    Public SSHevsys() As THSevsystem
    Public SSHwisch() As THSwinkelschiene
    Public SSHbldq() As THSbldquer
    Public SSHaufd() As THSaufdquer
    Public SSHevq() As THSevquer
    Public SSHflgq() As THSflgquer
    Public SSHsteg() As THSsteg
    Public SSHsprq() As THSsprossequer
    Public SSHsprgq() As THSglassprossequer
    Public SSHsprrq() As THSsprrahmquer
    Public SSHspr456() As THSsprosse456
    Public SSHnfvar() As THSNutFalzVariante
    Public SSHblda() As THSbldaussen
    Public SSHsprra() As THSsprrahmaussen
    Public SSHsprri() As THSsprrahminnen
    Public SSHbldi() As THSbldinnen
    Public SSHaufdi() As THSaufdinnen
    Public SSHevp() As THSevprofil
    Public SSHflga() As THSflgaussen
    Public SSHflgi() As THSflginnen
    Public SSHfeinla() As THSfeinlaussen
    Public SSHeckvb() As THSeckverbindung
    Public SSHfeckvb() As THSfeckverbindung
    Public SSHhorn() As THShornskizze
    Public SSHhornakt() As THShornaktion
    Public SSHzprof() As THSzusatzprofil
    Public SSHzusQS() As THSzusatzQuerschnitt
    Public SSHstlp() As THSstulpleiste
    Public SSHfarbealu() As THSfarbenalu
    Public SSHrs() As THSrschiene
    Public SSHgh() As THSglashalte
    Public SSHstabd() As THSstockabd
    Public SSHkantk() As THSkantelKopf
    Public SSHkantd() As THSkantelDaten
    Public SSHkantt() As THSkantelTyp
    Public SSHkantl() As THSkantelLaenge
    Public SSHgdt() As THSglasdickentabelle
    Public SSHvgldicken() As THSvglDicken
    Public SSHtabLS() As THStabelleLaengsstoss
    Public SSHsegmEnd() As SegmentAnschluss
    Public SSHfalzw() As THSfalzwechsel

    ''' <summary>
    ''' SSzvent is a separate Short count next to SSvent. The array's length and this value are
    ''' independent, so the count, not UBound, is what marks how many entries are filled.
    ''' </summary>
    Public SSzvent As Short
    Public SSvent() As TSvent

    ''' <summary>
    ''' The SRS arrays start as Nothing, like the SSH group. Their counter SRSz is the one member of
    ''' the group that exists before any ReDim.
    ''' </summary>
    Public SRSsys() As TRSsystem
    Public SRSsyskasten() As TRSkastensystem
    Public SRSkasten() As TRSkasten
    Public SRSlisteprofkasten() As TRSlisteprofilekasten
    Public SRSprofkasten() As TRSprofilekasten
    Public SRSkastenGrzPanzer() As TRSkastenGrzPanzer
    Public SRSsyspanzer() As TRSpanzersystem
    Public SRSpanzer() As TRSpanzer
    Public SRSlisteprofpanzer() As TRSlisteprofilepanzer
    Public SRSprofpanzer() As TRSprofilepanzer
    Public SRSsysbedien() As TRSbediensystem
    Public SRSbedienung() As TRSbedienung
    Public SRSartikelBed() As BedienArtikel
    Public SRSoben() As TRSanschlussOben
    Public SRSunten() As TRSanschlussUnten
    Public SRSleisteH() As TRSleisteHolz
    Public SRSleisteK() As TRSleisteKunst
    Public SRSkp() As TRSkastenprofil
    Public SRSpp() As TRSpanzerprofil
    Public SRSzp() As TRSzusatzprofil
    Public SRSvp() As TRSverstaerkung
    Public SRSzpZP() As TRSzusatzZumProfil
    Public SRSzub() As TRSzubehoer
    ''' <summary>
    ''' SRSzeit uses TKSzeiten, the same element type as SSKzeit further down, so records can be
    ''' copied between the two tables directly.
    ''' </summary>
    Public SRSzeit() As TKSzeiten
    Public SRSvsttab() As TRSversttab
    Public SRSvsttabz() As TRSversttabzeile
    Public SRSausfprof() As TRSausfuehrung
    Public SRSausfnrZus() As TRSausfnrzusatz
    Public SRSz As New TRSzaehler

    ''' <summary>
    ''' Three Short count/array pairs follow. Each count is the only record of how many entries are
    ''' meaningful, so resetting a count without clearing its array leaves stale records behind that
    ''' index.
    ''' </summary>
    Public SSztyp As Short
    Public SSeinzeltyp() As Thandeleinzeltyp

    Public SSzprt As Short
    Public SSpreistab() As Thandelpreistabelle

    Public SSzpc As Short
    Public SSprfcon() As Tpreisfindungscontainer

    ''' <summary>
    ''' The SSG arrays are declared here, but their counter SSGz appears after the SSK block. Code
    ''' that initializes this group has to touch both places.
    ''' </summary>
    Public SSGstd() As btrstandard
    Public SSGso() As btrsonder
    Public SSGsand() As btrsandwichCache

    Public SSKausfGrd() As TKSausfuehrungGrd
    Public SSKwindzone() As TKSwindlastzone
    Public SSKverweis() As TKSverweistabelle
    Public SSKvorbeleg() As TKSvorbelegungen
    Public SSKdichtsys() As TKSdichtungssystem
    Public SSKeckvb() As TKSeckverbindung
    Public SSKrsysv() As TKSbldsystemVariante
    Public SSKrsysa() As TKSbldsystemAllg
    Public SSKrsysp() As TKSbldsystemProfil
    Public SSKfsysv() As TKSflgsystemVariante
    Public SSKfsysa() As TKSflgsystemAllg
    Public SSKfsysp() As TKSflgsystemProfil
    Public SSKfsysdia() As TKSflgsystemDiagramm
    Public SSKflgdia() As TKSflgdiagramm
    Public SSKflgdialz() As TKSflgdiagrammLinienzug
    Public SSKflgdialzwahl() As TKSflgdiagrammLinienzugAuswahl
    Public SSKflgdialzlinie() As TKSflgdiagrammLinienzugLinie
    Public SSKflgdiaglasdicke() As TKSflgdiagrammGlasdicken
    ''' <summary>
    ''' SSKflgdialzstulp is a plain String array among record arrays. Its elements are Nothing after
    ''' a ReDim until assigned, so string members called on an unassigned entry throw
    ''' NullReferenceException.
    ''' </summary>
    Public SSKflgdialzstulp() As String
    Public SSKevsys() As TKSevsystem
    Public SSKsprvar() As TKSsprossenvariante
    Public SSKhpv() As TKShauptprofilVariante
    Public SSKhpvix() As TKShauptprofilVarianteIx
    Public SSKhp() As TKShauptprofil
    Public SSKhpf() As TKShauptprofilFormel
    Public SSKhpfakz() As TKShauptprofilFalzkz
    Public SSKhpvstaufbau() As TKSverstaerkungsaufbau
    Public SSKhpvstaufbauprof() As TKSverstaerkungsaufbauprofil
    Public SSKbp() As TKSbaugruppenprofil
    Public SSKbpf() As TKSbaugruppenprofilFormel
    Public SSKbpdivar() As TKSbaugruppenDichtVar
    Public SSKgll() As TKSglasleiste
    Public SSKgllf() As TKSglasleisteFormel
    Public SSKdi() As TKSdichtungsprofil
    Public SSKdif() As TKSdichtungsprofilFormel
    Public SSKdivar() As TKSdichtungsvariante
    Public SSKdivarzus() As TKSdichtungsvarianteZusatz
    ''' <summary>
    ''' gtDichtEA carries the gt prefix but sits inside the SSK block. It has no counter of its own
    ''' in this module.
    ''' </summary>
    Public gtDichtEA() As DichtungenEA
    Public SSKstvar() As TKSstulpvariante
    Public SSKvs() As TKSverstaerkung
    Public SSKvsf() As TKSverstaerkungFormel
    Public SSKvsr() As TKSverstaerkungRaster
    Public SSKzp() As TKSzusatzprofil
    Public SSKzpOb() As TKSzusatzZumObjekt
    Public SSKzeit() As TKSzeiten
    Public SSKvg() As TKSverglasung
    Public SSKvgdicke() As TKSverglasungProDicke
    Public SSKvgseite() As TKSverglasungSeite
    Public SSKzul() As TKSzulTab
    Public SSKzultestWo() As TKSzulPruefTabWo
    Public SSKzultestWas() As TKSzulPruefTabWas
    Public SSKaktausfprof() As TKSaktAusfProfile
    Public SSKausf() As TKSausfuehrungProfil
    Public SSKstangen() As TKSausfuehrungStange
    Public SSKvshp() As TKSverstaerkungProfil
    Public SSKvshpmass() As TKSverstaerkungMass
    Public SSKvsbesflg() As TKSverstBeschlagFlg
    Public SSKvsbes() As TKSverstBeschlag
    Public SSKvsbesmass() As TKSverstBeschlagMass
    Public SSKsofa() As TKSsonderfarbe
    ''' <summary>
    ''' SSKz is created with New at initialization, like SSHz, SRSz and SSGz. These counters can be
    ''' read even when their arrays are still Nothing.
    ''' </summary>
    Public SSKz As New TKSzaehler

    Public SSGz As New TGSzaehler

    ''' <summary>
    ''' CSaftmerk is constructed at initialization. CSvugr(4, 1) is a fixed 5 × 2 table of 10
    ''' Shorts, indexed 0..4 by 0..1.
    ''' </summary>
    Public CSaftmerk As New auftragsmerkmale
    Public CSvugr(4, 1) As Short

    Public umaftmerk As New UMCSaftmerk

    ''' <summary>
    ''' up and PRG start as String.Empty rather than Nothing, so Length, concatenation and
    ''' comparisons on them work before any assignment. gsProjektverzeichnis further down has no
    ''' initializer and is Nothing.
    ''' </summary>
    Public up As String = String.Empty
    Public PRG As String = String.Empty

    ''' <summary>
    ''' BSiz is created here. The four ident arrays after it start unsized.
    ''' </summary>
    Public BSiz As New Tidzaehler

    Public BSidbp() As TidentBP
    Public BSidpp() As TidentPP
    Public BSidps() As TidentPS
    Public BSidpe() As TidentPE

    ''' <summary>
    ''' BS1kz and BS2kz are two separate Tkpzaehler instances. Each heads six coupling arrays with
    ''' identical element types, so changing one set's counter or arrays leaves the other set
    ''' untouched.
    ''' </summary>
    Public BS1kz As New Tkpzaehler

    Public BS1koppueb() As Tkopplungueberblick
    Public BS1koppteil() As Tkopplungteil
    Public BS1koppkoord() As Tkopplungkoordinaten
    Public BS1koppfeld() As Tkopplungfeld
    Public BS1koppkopie() As Tkopplungkopie
    Public BS1kopprep() As TkopplungReparatur

    Public BS2kz As New Tkpzaehler

    Public BS2koppueb() As Tkopplungueberblick
    Public BS2koppteil() As Tkopplungteil
    Public BS2koppkoord() As Tkopplungkoordinaten
    Public BS2koppfeld() As Tkopplungfeld
    Public BS2koppkopie() As Tkopplungkopie
    Public BS2kopprep() As TkopplungReparatur

    Public anzmal As Short
    Public mal() As malaktion

    Public btz As Short
    ''' <summary>
    ''' Because VB arrays start at index 0, ReDim bldraster(btz) allocates btz + 1 elements. Element
    ''' 0 exists but lies outside the stated range, and the same holds for each table commented this
    ''' way below.
    ''' </summary>
    Public bldraster() As rasterseite 'begrenzt 1,btz

    Public anzprs As Short
    Public prstab() As prssatz  'begrenzt 1,anzprs

    Public anzeck As Short
    Public eckentab() As ecksatz    'begrenzt 1,anzeck

    Public CSanzu As Short
    Public vbldrutab() As utlg   'begrenzt 1,CSanzu

    Public CSanzl As Short
    Public vlutab() As lufteingabe   'begrenzt 1,CSanzl

    ''' <summary>
    ''' vputab and vrutab share the element type prsutlg but have separate counts, so records can
    ''' pass between them while their fill levels stay independent.
    ''' </summary>
    Public CSanzpu As Short
    Public vputab() As prsutlg   'begrenzt 1,CSanzpu

    Public CSanzru As Short
    Public vrutab() As prsutlg   'begrenzt 1,CSanzru

    Public CSanzschr As Short
    Public vsutab() As schrutlg  'begrenzt 1,CSanzschr

    Public CSanzk As Short
    Public kantetab() As kanteneingabe  'begrenzt 1,CSanzk

    Public CSanzw As Short
    Public winktab() As winkeleingabe   'begrenzt 1,CSanzw

    ''' <summary>
    ''' ebenes and ebenew both hold VermEbene with separate counts. ebenet uses a different type,
    ''' unterebene.
    ''' </summary>
    Public CSanzseb As Short
    Public ebenes() As VermEbene   'begrenzt 1,CSanzseb

    Public CSanzweb As Short
    Public ebenew() As VermEbene  'begrenzt 1,CSanzweb

    Public CSanzb As Short
    Public bogentab() As bogeneingabe    'begrenzt 1,CSanzb

    Public CSanzteb As Short
    Public ebenet() As unterebene  'begrenzt 1,CSanzteb

    ''' <summary>
    ''' CSanzpfo and CSanzrie are counts with no array declared beside them in this module.
    ''' </summary>
    Public CSanzpfo As Short
    Public CSanzrie As Short

    Public BSzbogen As Short
    Public BSbogen() As Tbogen

    Public BSztext As Short
    Public BSbemerkung() As Tbemerkung

    Public BSzsondprs As Short
    Public BSsondprs() As Tsonderfallprs

    Public BSzfbank As Short
    Public BSfbank() As Tfensterbankwerte

    Public BSzewdb As Short
    Public BSewdbsys() As TEntwaesserungDuebelsystem

    ''' <summary>
    ''' BS1z/BS2z and BS1fz/BS2fz are paired counter instances, one per numbered set. BSz has its
    ''' own type, Tgzaehler.
    ''' </summary>
    Public BS1z As New Tzaehler
    Public BS2z As New Tzaehler
    Public BSz As New Tgzaehler
    Public BS1fz As New Tfzaehler
    Public BS2fz As New Tfzaehler

    Public BSzurbld As Short
    Public BSurbld() As Turblendrahmen

    ''' <summary>
    ''' BSvent has no count or counter of its own here, so its UBound is the only size information
    ''' this module provides.
    ''' </summary>
    Public BSvent() As TVentDarstellung

    ''' <summary>
    ''' The two counters are constructed separately, so indices 0 and 1 refer to distinct objects.
    ''' Index 2 is out of range unless the array is ReDimmed.
    ''' </summary>
    Public BSstpz() As TSTPzaehler = {New TSTPzaehler(), New TSTPzaehler()}

    ''' <summary>
    ''' BSrollz has the same two-element layout as BSstpz, with a distinct object at index 0 and at
    ''' index 1.
    ''' </summary>
    Public BSrollz() As TROLLzaehler = {New TROLLzaehler(), New TROLLzaehler()}

    ''' <summary>
    ''' The BS1 block and the BS2 block starting below each declare 33 arrays with matching element
    ''' types. The order of declaration differs, but every BS1 array has a BS2 counterpart of the
    ''' same type.
    ''' </summary>
    Public BS1elemupd() As TElementUpdate
    Public BS1bldupd() As Trahmenupdate
    Public BS1pfupd() As Tpfostensuchkriterien
    Public BS1zwbld() As Tzwblendrahmen
    Public BS1bldueb() As Tbldueberblick
    Public BS1bld() As Tblendrahmen
    Public BS1iverb() As Tiverbindung
    Public BS1averb() As Taverbindung
    Public BS1akverb() As Takverbindung
    Public BS1zverb() As Tzverbindung
    Public BS1zkverb() As Tzkverbindung
    Public BS1zwnb() As Tzwbldnachbld
    Public BS1pmbld() As Tprsmachtbld
    Public BS1pmff() As TprsmachtbldFolge
    Public BS1plbld() As Tprsloeschtbld
    Public BS1bnbld() As Tbldnachbld
    ''' <summary>
    ''' BS1aufdf, like BS2aufdf, is a Short array among record arrays. Its elements start at 0 after
    ''' a ReDim.
    ''' </summary>
    Public BS1aufdf() As Short
    Public BS1aufd() As Taufdopplung
    Public BS1zusaufd() As Taufdopplung
    Public BS1kpmaufd() As TKopplungMachtAufdopplung
    Public BS1aufdgehr() As TzuordnungGehrung
    Public BS1pfueb() As Tkopplungueberblick
    Public BS1pfteil() As Tkopplungteil
    Public BS1pfdat() As Tkopplungkoordinaten
    Public BS1prs() As Tprs
    Public BS1bzprof() As Tbldzusatzprofil
    Public BS1zpIdx() As TZusatzZumProfilIndex
    Public BS1zpProf() As TZusatzZumProfil
    Public BS1AnlfIdxBld() As IndexAnliegendeFelderErf
    Public BS1AnlfBld() As AnliegendeFelderErf
    Public BS1AnlfIdxPf() As IndexAnliegendeFelderErf
    Public BS1AnlfPf() As AnliegendeFelderErf
    Public BS1ohneAV() As TohneAV

    ''' <summary>
    ''' This block mirrors the BS1 block type for type, so one routine handling a given element type
    ''' can be applied to either set.
    ''' </summary>
    Public BS2elemupd() As TElementUpdate
    Public BS2bldupd() As Trahmenupdate
    Public BS2pfupd() As Tpfostensuchkriterien
    Public BS2zwbld() As Tzwblendrahmen
    Public BS2bldueb() As Tbldueberblick
    Public BS2bld() As Tblendrahmen
    Public BS2aufdf() As Short
    Public BS2aufd() As Taufdopplung
    Public BS2zusaufd() As Taufdopplung
    Public BS2kpmaufd() As TKopplungMachtAufdopplung
    Public BS2aufdgehr() As TzuordnungGehrung
    Public BS2pfueb() As Tkopplungueberblick
    Public BS2pfteil() As Tkopplungteil
    Public BS2pfdat() As Tkopplungkoordinaten
    Public BS2prs() As Tprs
    Public BS2zwnb() As Tzwbldnachbld
    Public BS2pmbld() As Tprsmachtbld
    Public BS2pmff() As TprsmachtbldFolge
    Public BS2plbld() As Tprsloeschtbld
    Public BS2bnbld() As Tbldnachbld
    Public BS2averb() As Taverbindung
    Public BS2iverb() As Tiverbindung
    Public BS2akverb() As Takverbindung
    Public BS2zverb() As Tzverbindung
    Public BS2zkverb() As Tzkverbindung
    Public BS2bzprof() As Tbldzusatzprofil
    Public BS2zpIdx() As TZusatzZumProfilIndex
    Public BS2zpProf() As TZusatzZumProfil
    Public BS2AnlfIdxBld() As IndexAnliegendeFelderErf
    Public BS2AnlfBld() As AnliegendeFelderErf
    Public BS2AnlfIdxPf() As IndexAnliegendeFelderErf
    Public BS2AnlfPf() As AnliegendeFelderErf
    Public BS2ohneAV() As TohneAV

    ''' <summary>
    ''' BSpfaustlg shares the element type Tprs with BS1prs and BS2prs. BSblaustlg shares
    ''' Tblendrahmen with BS1bld and BS2bld. Records can therefore be moved between these arrays and
    ''' the numbered sets without conversion.
    ''' </summary>
    Public BSteiltpf() As Tteiltwechselprofil
    Public BSpfaustlg() As Tprs

    Public BSteiltbl() As Tteiltwechselprofil
    Public BSblaustlg() As Tblendrahmen

    Public BSwg() As WechselGebilde
    Public BSwvB() As WechselVerbindungBld
    Public BSwvP() As WechselVerbindungPf

    ''' <summary>
    ''' These four arrays repeat the types of the BS1Anlf and BS2Anlf arrays as a third, independent
    ''' set. BSanlBldfeld and BSanlPfosten both hold InfoAnliegend.
    ''' </summary>
    Public BSanlfIdxBld() As IndexAnliegendeFelderErf
    Public BSanlfBld() As AnliegendeFelderErf
    Public BSanlfIdxPf() As IndexAnliegendeFelderErf
    Public BSAnlfPf() As AnliegendeFelderErf
    Public BSanlBldfeld() As InfoAnliegend
    Public BSanlPfosten() As InfoAnliegend

    ''' <summary>
    ''' The BSvb arrays have no counter in this module, so their sizes are known only through UBound
    ''' once they have been ReDimmed.
    ''' </summary>
    Public BSvbIdx() As TVerbinderZumProfilIndex
    Public BSvbDaten() As TVerbinderZumProfil
    Public BSvbGehr() As TVerbinderGehrung
    Public BSvbPtr() As TVerbinderZeiger
    Public BSvbListe() As TVerbinderListe
    Public BSvbZumSet() As TASverbinderZumSet

    Public BSvstprof() As TverstaerkungProfil

    Public BSdichtvarBG() As TDichtvarBgrpProfil
    Public BSdichtEABG() As TDichtEABgrpProfil

    Public BSrollber() As TROLLbereich
    Public BSrollpf() As TROLLpfosten
    Public BSrollansU() As TROLLansunten
    Public BSrollansO() As TROLLansoben
    Public BSrollsonst() As TROLLsonstiges
    Public BSrollprof() As TROLLprofile
    Public BSrollallg() As TROLLallgemein
    Public BSrollbedien() As TROLLbediengruppe
    Public BSrollid() As TROLLid
    ''' <summary>
    ''' BSrollsonder holds Tzwblendrahmen, the same type as BS1zwbld and BS2zwbld, even though it
    ''' sits among the BSroll arrays.
    ''' </summary>
    Public BSrollsonder() As Tzwblendrahmen

    ''' <summary>
    ''' The BS1 block here and the BS2 block below each declare ten arrays with matching types,
    ''' continuing the pairing of the two numbered sets.
    ''' </summary>
    Public BS1bldfelds() As Tbldfeldseite
    Public BS1bldfeldsteil() As Tbldfeldseiteteil
    Public BS1felds() As Tfeldseite
    Public BS1feldsupd() As Trahmenupdate
    Public BS1einlf() As Short
    Public BS1einl() As Teinleger
    Public BS1einlgehr() As TzuordnungGehrung
    Public BS1fzprof() As Tflgzusatzprofil
    Public BS1zuseinl() As Teinleger
    Public BS1sprmeinl() As TsprosseMachtEinleger

    Public BS2bldfelds() As Tbldfeldseite
    Public BS2bldfeldsteil() As Tbldfeldseiteteil
    Public BS2felds() As Tfeldseite
    Public BS2feldsupd() As Trahmenupdate
    Public BS2einlf() As Short
    Public BS2einl() As Teinleger
    Public BS2einlgehr() As TzuordnungGehrung
    Public BS2fzprof() As Tflgzusatzprofil
    Public BS2zuseinl() As Teinleger
    Public BS2sprmeinl() As TsprosseMachtEinleger


    Public BSvarupd() As Tvariantenupdate

    Public BSbldfeld() As Tbldfeld
    Public BSbldeinlgehr() As TzuordnungGehrung

    Public BSfeldupd() As Tfeldupdate

    Public BSfeldueb() As Tfeldueberblick
    ''' <summary>
    ''' BSfeldK3T and BSfeldFluegelRahmenZeichnungK3T share the element type TfeldK3Tec.
    ''' </summary>
    Public BSfeldK3T() As TfeldK3Tec
    Public BSfeldFluegelRahmenZeichnungK3T() As TfeldK3Tec

    Public BSbeschlag() As Tbeschlag
    Public BSbesparam() As TbeschlagParameter

    Public BSurfelds() As Turfeldseite

    Public BSfehlStulp() As FehlendesStulpprofil

    ''' <summary>
    ''' BSzebene and BSzrang are standalone Short values that default to 0, with no arrays tied to
    ''' them here.
    ''' </summary>
    Public BSzebene As Short
    Public BSzrang As Short

    ''' <summary>
    ''' BSfeldtab is a two-dimensional Short array without bounds. ReDim Preserve can change only
    ''' its last dimension, so changing the first dimension needs a plain ReDim, which drops the
    ''' contents.
    ''' </summary>
    Public BSfeldtab(,) As Short
    Public BSredFlg() As TreduzierteFluegelseite
    Public BSredGlas() As TreduzierteGlasseite

    Public gtEaDi() As ProfilInfoDichtungEA
    Public BSstulpEA() As TstulpInfoEA
    ''' <summary>
    ''' BSeinlER and BSflgER share the element type EckigRundEinleger.
    ''' </summary>
    Public BSeinlER() As EckigRundEinleger '[Modul50_Flg]
    Public BSflgER() As EckigRundEinleger '[Modul50_Flg]

    Public BSsprteinl() As TsprosseTeiltEinleger

    Public BSspr() As TEinzelSprosse
    Public BSsprbenutzer() As Tsprossebenutzer

    Public BSsprfeld() As Tsprossenfeldueberblick
    Public BSsprfeldseite() As Tsprossenfeldseite
    Public BSvssprfeld() As Tvorsatzrahmenueberblick
    Public BSvssprfeldseite() As Tvorsatzrahmenseite
    ''' <summary>
    ''' The HS arrays use their own overview and sprosse types. HSsprfeldseite, however, uses
    ''' Tsprossenfeldseite, the same type as BSsprfeldseite.
    ''' </summary>
    Public HSsprfeld() As Hsprossenfeldueberblick
    Public HSsprfeldseite() As Tsprossenfeldseite
    Public HSspr() As HEinzelSprosse

    Public gtSprUmr() As UmrissSeite

    Public gtBezSprGll() As TBezugSprosseGlasleiste

    Public BSfuellobj() As FuellungsGeneratorObjekt
    Public BSfuellflg() As FuellungsGeneratorFeld
    Public BSfuellitem() As FuellungsGeneratorDaten
    Public BSfuellskz() As FuellungsAuswahlDaten

    ''' <summary>
    ''' BSjpg is a jagged array: each outer element is a separate Byte array that can have its own
    ''' length. After the outer ReDim, each inner element is Nothing until it is assigned.
    ''' </summary>
    Public BSjpg()() As Byte

    Public BSglasupd() As Tglasupdate
    Public BSglas() As Tglas
    Public BSglasK3Tec() As TglasK3Tec
    Public BSglasseite() As Tglasseite

    Public BSgllfeld() As Tgllfeld
    Public BSgllfelds() As Tgllfeldseite
    Public BSgllfeldsteil() As Tgllfeldseiteteil
    Public BSglasleiste() As Tgllseite
    Public BSgllupd() As Tgllseiteupd

    Public BSanlGebGll() As TanlgebogeneGll

    ''' <summary>
    ''' giGllGlas is a plain Short array with no count here. Its elements start at 0 after a ReDim.
    ''' </summary>
    Public giGllGlas() As Short

    Public BSfuellbeleg() As Short
    Public BSfuellDaten() As FuellungsDaten

    ''' <summary>
    ''' BSmodell and gtModell share TModellProzentAufschlag, so entries can be copied from one table
    ''' to the other directly.
    ''' </summary>
    Public BSmodell() As TModellProzentAufschlag
    Public gtModell() As TModellProzentAufschlag

    ''' <summary>
    ''' gtGlasProdukt shares the element type GlasProdukt with gtBesExP, declared with the export
    ''' arrays.
    ''' </summary>
    Public gtGlasProdukt() As GlasProdukt
    Public gtMapSpr() As GlasProduktMappingSprosse
    Public gtSysSpr() As GlasProduktSystemSprosse

    Public gtCacheGetSpr() As CacheGetSprosseData

    Public gtGPz As New GlasProduktZaehler
    Public gsGemappteGlasprodukte As String = String.Empty

    ''' <summary>
    ''' These are two further Short count/array pairs with separate counts.
    ''' </summary>
    Public BSzstdpruef As Short
    Public BSstdpruef() As Tstandardglaspruefung
    Public BSzsopruef As Short
    Public BSsopruef() As Tsonderglaspruefung

    ''' <summary>
    ''' This error state combines Short counters and Boolean flags. csFehlerzeile is declared As
    ''' Integer, so its range extends to 2,147,483,647, while the Short counters beside it stop at
    ''' 32767.
    ''' </summary>
    Public xiFehlges As Short
    Public xiFehlanz As Short
    Public xiFehldat As Short
    Public xiAnzHinw As Short
    Public xbDirektfehler As Boolean
    Public xbDateifehler As Boolean
    Public xtFehler() As Fehlersatz
    Public xtStatIdent As New FehlerIdentifizierung
    Public csFehlerzeile As Integer
    Public csanzeige As String = String.Empty
    Public csAnzeigeWoher As String = String.Empty

    ''' <summary>
    ''' The array has 21 entries, indices 0..20, each built with its own New at initialization.
    ''' CSoffen(20) below also has 21 elements, so one index from 0 to 20 addresses both.
    ''' </summary>
    Public gtCSblk() As Byte128 = {New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(),
                                    New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(),
                                    New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128()}
    Public CSoffen(20) As Boolean

    Public xiProgramm As Short
    Public xbLesenPos As Boolean
    ''' <summary>
    ''' xsAllgVerw is constructed at initialization, so it is not Nothing when first read.
    ''' xsProgAbbruch is built the same way.
    ''' </summary>
    Public xsAllgVerw As New FixedString(2)

    ''' <summary>
    ''' gtTPblk has the same 21-entry shape as gtCSblk, and TPoffen(20) matches it index for index.
    ''' </summary>
    Public gtTPblk() As Byte128 = {New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(),
                                    New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(),
                                    New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128(), New Byte128()}
    Public TPoffen(20) As Boolean

    Public xsProgAbbruch As New FixedString(2)
    Public gsFormNr As String = String.Empty

    Public giModusFensterMass As Short

    Public gtProfilSeite() As TProfilProSeite
    Public gtVergl() As TVerglasung
    Public gtVerglDaten() As TVerglasungProDicke
    Public gtGlasLeiste() As tGlasleiste
    Public gtDichtInfo() As TDichtungsinformationen
    Public gtVersieg() As TVersiegelung
    Public gtVorlege() As TVorlegeband

    ''' <summary>
    ''' The two table counters are built up front at indices 0 and 1, like BSstpz and BSrollz.
    ''' </summary>
    Public gtZaeAuswTab() As TzaehlerGlasAuswTab = {New TzaehlerGlasAuswTab(), New TzaehlerGlasAuswTab()}

    Public gsZulSysA() As String
    Public gsZulSysB() As String
    ''' <summary>
    ''' gtVarAllg is a single object that exists from initialization. The gtVar arrays around it
    ''' stay Nothing until sized.
    ''' </summary>
    Public gtVarAllg As New TVarianteAllgemein
    Public gtVarFa() As TVarianteFlgAussen
    Public gtVarFaBi() As TVarianteFlgAussenBldInnen
    Public gtVarFaBiFw() As TVarianteFlgAussenBldInnenFw
    Public gtVarBi() As TVarianteBldInnen
    Public gtVarBiFw() As TVarianteBldInnenFw
    Public gtVarBldEinl() As TVarianteBldEinleger
    Public gtVarBldEinlFw() As TVarianteBldEinlegerFw
    Public gtZulSysI() As TzulSystem
    Public gtVarFi() As TVarianteFlgInnen
    Public gtVarEinlI() As TVarianteEinlInnen

    ''' <summary>
    ''' gtBesExZ and gtBesExAZ share ExportZeiten. The four String arrays at the end of the group
    ''' hold Nothing in each element until assigned.
    ''' </summary>
    Public gtBesExPos() As ExportPosition
    Public gtBesExFlg() As ExportFluegel
    Public gtBesExS() As ExportSeite
    Public gtBesExA() As ExportArtikel
    Public gtBesExZ() As ExportZeiten
    Public gtBesExAZ() As ExportZeiten
    Public gtBesExU() As ExportUmriss
    Public gtBesExGD() As ExportGlasDaten
    Public gtBesExP() As GlasProdukt
    Public gsBesExG() As String
    Public gsBesExF() As String
    Public gsBesExW() As String
    Public gsBesExH() As String

    ''' <summary>
    ''' The SSJ group and the SSF group below declare the same eight types, each with its own
    ''' TJSzaehler instance. A routine taking these types can fill either set, and the two sets
    ''' never share storage.
    ''' </summary>
    Public SSJz As New TJSzaehler
    Public SSJsys() As TJSsystem
    Public SSJsysausf() As TJSsystemausf
    Public SSJbed() As TJSbedienart
    Public SSJfarbe() As TJSfarbe
    Public BSallgJ() As TJFallgemein
    Public BSbereichJ() As TJFbereich
    Public BSeinJ() As TJFbenutzereingabe

    Public SSFz As New TJSzaehler
    Public SSFsys() As TJSsystem
    Public SSFsysausf() As TJSsystemausf
    Public SSFbed() As TJSbedienart
    Public SSFfarbe() As TJSfarbe
    Public BSallgF() As TJFallgemein
    Public BSbereichF() As TJFbereich
    Public BSeinF() As TJFbenutzereingabe

    ''' <summary>
    ''' BSkbz is created at initialization. The four TKBF arrays after it start unsized.
    ''' </summary>
    Public BSkbz As New TKBzaehler
    Public BSfmodus() As TKBFModus
    Public BSfitem() As TKBFItem
    Public BSfmodusein() As TKBFModusEin
    Public BSfitemein() As TKBFItemEin

    ''' <summary>
    ''' SSMz and SSMallg exist from initialization. SSMdetail and SSMdetailAkt share TMPdetail, so
    ''' records can be copied between the two.
    ''' </summary>
    Public SSMz As New TMPzaehler
    Public SSMallg As New TMPallgemein
    Public SSMsprpr() As TMPsprpreis
    Public SSMartnr() As TMPartikel
    Public SSMzeit() As TMPzeiten
    Public SSMgrdmat() As TMPgrundmaterial
    Public SSMsprtyp() As TMPsprossentyp
    Public SSMoberfl() As TMPoberflaeche
    Public SSMpalette() As TMPpalette
    Public SSMprgrp() As TMPpreisgruppe
    Public SSMdetail() As TMPdetail
    Public SSMdetailAkt() As TMPdetail
    Public SSMholzart() As TMPholzart
    Public SSManstrich() As TMPanstrich

    Public gbGlasProdukt As Boolean
    Public gbKomplettesGlasProdukt As Boolean

    Public gsProjektverzeichnis As String
    Public gsLastVorgangsNummerFuerProjektverzeichnis As String

    ''' <summary>
    ''' giAnzTuerKonfigurator is a count beside two arrays. The four Boolean flags after them start
    ''' as False because they have no initializer.
    ''' </summary>
    Public giAnzTuerKonfigurator As Short
    Public gsTuerKonfigurator() As String
    Public gtTuerKonfiguratorInfo() As TuerkonfiguratorDaten
    Public gbTuerKonfiguratorDpi As Boolean
    Public gbTuerKonfiguratorDormenia As Boolean
    Public gbTuerKonfiguratorNorvivex As Boolean
    Public gbTuerKonfiguratorTorvavik As Boolean

    ''' <summary>
    ''' giAnzStdGlasArten is a count with no array declared beside it in this module.
    ''' </summary>
    Public giAnzStdGlasArten As Short

    Public giAnzEckKorr As Short
    Public gtBldEckKorr() As BldEckKorrektur

    Public gbSprossenUeberlappung As Boolean
    Public gbSprossenUeberlappungKombi As Boolean
    Public gbAufrufAusSprGebilde As Boolean
    Public gbAufrufAusSprEingabe As Boolean
    ''' <summary>
    ''' gtSprGebildeAktion is constructed at initialization, while the Boolean flags before it
    ''' default to False.
    ''' </summary>
    Public gtSprGebildeAktion As New berechnungbildgrenzen

    Public gbUngleicherEinstandGlas As Boolean

    Public giIdxRsys As Short

    Public gbExakteTyp6Sprossen As Boolean

    ''' <summary>
    ''' These are three Short count/array pairs. Each count must be kept in step with its array by
    ''' the code that fills them.
    ''' </summary>
    Public giAnzHolzPfCh As Short
    Public giHolzPfCh() As Short

    Public giAnzBldUpd As Short
    Public gtBldUpd() As Trahmenupdate

    Public giMeldungVgTab As Short
    Public gtMeldungVgTab() As MeldungVerglasungstabelle

    ''' <summary>
    ''' gtFremdRol exists from initialization, so its members can be read without a prior New.
    ''' </summary>
    Public gtFremdRol As New FremdRolladen

    ''' <summary>
    ''' SSAverbsetVerb, SSAverbsetZus and SSAverbSetZusAusgabe share TASverbindersetProfile.
    ''' SSAeigenitem shares TASeigenschaft with SSAeigen.
    ''' </summary>
    Public SSAz As New TASzaehler
    Public SSAeigen() As TASeigenschaft
    Public SSAgewicht() As TASprofilgewicht
    Public SSAvbkomp() As TASverbundkomponente
    Public SSAzuvbkomp() As TASzugeordneteVerbundkomponente
    Public SSAliefervar() As TASliefervariante
    Public SSAverb() As TASverbinder
    Public SSAverbvar() As TASverbindervariante
    Public SSAverbdaten() As TASverbinderdaten
    Public SSAverbprof() As TASverbinderprofil
    Public SSAverbset() As TASverbinderset
    Public SSAverbsetVerb() As TASverbindersetProfile
    Public SSAverbsetZus() As TASverbindersetProfile
    Public SSAzutrSet() As Short
    Public SSAverbSetAusgabe() As TASverbindersetAusgabe
    Public SSAverbSetZusAusgabe() As TASverbindersetProfile
    Public SSArollprof() As TASrollprofil
    Public SSAausf() As TASausfuehrung
    Public SSAausfvar() As TASausfvariante
    Public SSAprgliste() As TASpreisgruppenliste
    Public SSAprgrp() As TASpreisgruppe
    Public SSAprges() As TASpreisgestaltung
    Public SSAgrdaufdvar() As TASgrdAufdVariante
    Public SSAeigenblock() As TEigenschaftenBlock
    Public SSAeigenitem() As TASeigenschaft
    Public SSAlisteUf() As UfWertAufrufListe
    Public SSAzeileUf() As UfWertAufrufListeZeile
    Public SSAbestnrTab() As TASbestellnrtab
    Public SSAbestnrVor() As TASbestellnrvorschrift
    Public SSAdaemmzone() As TASdaemmzone
    Public SSAbearbsystem() As TASbearbeitungsSystem
    Public SSAbearbfilter() As TASbearbeitungsFilter
    Public SSAbearbmakro() As TASbearbeitungsMakro
    Public SSAbearbkennung() As TASbearbeitungsKennung

    ''' <summary>
    ''' SSewdbz and SSentwdueb form their own counter/array pair, apart from BSzewdb and BSewdbsys
    ''' declared earlier.
    ''' </summary>
    Public SSewdbz As New Tewdbsyszaehler
    Public SSentwdueb() As StdEntwDuebsysteme

    Public gbStandardAufdEinlAufSchraeg As Boolean

    ''' <summary>
    ''' geBTM1 and geBTM2 are three-dimensional Single arrays without bounds. As with BSfeldtab,
    ''' ReDim Preserve can change only their last dimension.
    ''' </summary>
    Public geBTM1(,,) As Single
    Public geBTM2(,,) As Single

    Public gbServiceDateienNachDTemp As Boolean

    Public gbDreieckFluegelteil As Boolean

    Public BSprfch() As Tprfchange

    Public gbSonderfallBogenGeradeUntenDurch As Boolean
    Public gbSonderfallBogenGeradeUntenZwischen As Boolean

    Public gbBeschichterpreiseInDatei As Boolean
    Public gbUfwerteProfilInDatei As Boolean

    ''' <summary>
    ''' This is the only Boolean in the module with an initializer. It starts True, while every
    ''' other Boolean field starts False.
    ''' </summary>
    Public gbNeueRollladenStammdaten As Boolean = True

    Public gbAussenProfilKastenNeuLesen As Boolean

    Public gbTestSyscon As Boolean

    Public gbKopplungUanHanpassen As Boolean

    Public gbKnotenKantenModell As Boolean

    Public gbKantelNrAbschneiden As Boolean

    Public gbKorrEinstFlgAusBeschlag As Boolean

    ''' <summary>
    ''' giAnzFlgSysWechsel is the count beside giFeldNrFlgSysWechsel. Its value is independent of
    ''' the array's length.
    ''' </summary>
    Public giAnzFlgSysWechsel As Short
    Public giFeldNrFlgSysWechsel() As Short


    ''' <summary>
    ''' welches Profil erzeugt welche Sicken?
    ''' </summary>
    Public giAnzPfSD As Short
    ''' <summary>
    ''' gtPfSD sits with the count giAnzPfSD above it. As with the other pairs, the count and the
    ''' array must be updated together.
    ''' </summary>
    Public gtPfSD() As EckVbSDausStammdaten

    ''' <summary>
    ''' giAnzPfElemNr and giPfElemNr form another Short count/array pair.
    ''' </summary>
    Public giAnzPfElemNr As Short
    Public giPfElemNr() As Short

    Public gbKunstRahmenSystemTausch As Boolean

    Public gbErsterServiceAufrufBeschlag As Boolean

    ''' <summary>
    ''' The array holds 17 names at indices 0..16. Thirteen of them use a Name~Frame or Name~Sash
    ''' form, while StichMass, AufdeckMass, ElWidth and ElHeight have no tilde. Code that splits an
    ''' entry on "~" gets a single part for those four, and Schattennut appears only with ~Sash.
    ''' Because the array is public, any routine can overwrite its entries.
    ''' </summary>
    Public gsBeschlagAutoParameter() As String = {"HalbMass~Frame", "HalbMass~Sash", "TB_TiefenFeld~Frame", "TB_TiefenFeld~Sash",
                                                  "TB_MaterialFeld~Frame", "TB_MaterialFeld~Sash", "StichMass", "AufdeckMass",
                                                  "ProfilGedreht~Frame", "ProfilGedreht~Sash", "FreiMassInnen~Sash", "FreiMassAussen~Sash",
                                                  "FreiMassInnen~Frame", "FreiMassAussen~Frame", "Schattennut~Sash", "ElWidth", "ElHeight"}

End Module
