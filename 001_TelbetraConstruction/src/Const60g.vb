''' <summary>
''' Holds the program-wide constants in a module, so code that imports the namespace can use every
''' name without qualifying it. Many groups are plain sequential codes. Others are distinct powers
''' of two, meant to be combined with Or and tested with And. Because these are Const members, their
''' values are copied into the calling code when it is compiled, so changing one means rebuilding
''' every project that uses it. Several groups reuse the same numbers, so a bare number has meaning
''' only together with the group it came from.
''' </summary>
Public Module Const60g
    ' Bitwerte 0 bis 7 eines Kennzeichenbytes.
    Public Const BIT0 As Integer = 1
    Public Const BIT1 As Integer = 2
    Public Const BIT2 As Integer = 4
    Public Const BIT3 As Integer = 8
    Public Const BIT4 As Integer = 16
    Public Const BIT5 As Integer = 32
    Public Const BIT6 As Integer = 64
    Public Const BIT7 As Integer = 128
    Public Const kiCharLg As Integer = 2
    Public Const ksDateiSuffix As String = "_U"
    Public Const kiSkizzensatzKopfLg As Short = 144
    ''' <summary>
    ''' Mode codes sit in blocks of one hundred, with the main modes stepping by 100 from
    ''' kiMainEntwurf to kiMainK3Tec3D. The Entw sub-modes 102 to 140 stay inside the 100 block, so
    ''' kiEntwPfostenListe 122 still lies below kiMainBemassung 200. The F1 codes 80 and 81 fall
    ''' between 0 and 100, and kiMainBatch is the only negative value.
    ''' </summary>
    Public Const kiMainBatch As Short = -100
    Public Const kiMainAnsicht As Short = 0
    Public Const kigF1MitBild As Short = 80
    Public Const kigF1Liste As Short = 81
    Public Const kiMainEntwurf As Short = 100
    Public Const kiEntwurfSpeichern As Short = 102
    Public Const kiEntwUmriss As Short = 110
    Public Const kiEntwPfosten As Short = 120
    Public Const kiEntwPfostenSitzEcke As Short = 121
    Public Const kiEntwPfostenListe As Short = 122
    Public Const kiEntwKoppeln As Short = 130
    Public Const kiEntwTangUeb As Short = 140
    Public Const kiMainBemassung As Short = 200
    Public Const kiMainBeschlag As Short = 300
    Public Const kiMainFluegel As Short = 400
    Public Const kiMainRahmen As Short = 500
    Public Const kiMainSprossen As Short = 600
    Public Const kiMainFuellung As Short = 700
    Public Const kiMainRolladen As Short = 800
    Public Const kiMainHandel As Short = 900
    Public Const kiMainKonbez As Short = 1000
    Public Const kiMainK3TecEditing As Short = 1100
    Public Const kiMainK3Tec3D As Short = 1200
    ''' <summary>
    ''' These match the Win32 CreateFile access, share and creation values. &amp;H80000000 does not
    ''' fit a positive Integer, so GENERIC_READ is stored as -2147483648 and must be combined
    ''' bitwise rather than compared by sign or size.
    ''' </summary>
    Public Const GENERIC_READ As Integer = &H80000000
    Public Const GENERIC_WRITE As Integer = &H40000000
    Public Const FILE_SHARE_READ As Integer = 1
    Public Const FILE_SHARE_WRITE As Integer = 2
    Public Const OPEN_EXISTING As Short = 3
    Public Const CREATE_ALWAYS As Short = 2
    ''' <summary>
    ''' ASCII carriage return and line feed; a Windows line ending is kiReturn followed by
    ''' kiLineFeed.
    ''' </summary>
    Public Const kiReturn As Short = 13
    Public Const kiLineFeed As Short = 10
    ''' <summary>
    ''' The encoding selectors are consecutive codes 0 to 4, not bit flags, so Or-ing two of them
    ''' yields a different code. For example, kiANSI Or kiOEMdirekt is 3, which is kiANSIdirekt.
    ''' </summary>
    Public Const kiOEM As Short = 0
    Public Const kiANSI As Short = 1
    Public Const kiOEMdirekt As Short = 2
    Public Const kiANSIdirekt As Short = 3
    Public Const kiUNICODE_AutoDetect As Short = 4
    Public Const kiAverbindung As Short = 1
    Public Const kiAkverbindung As Short = 2
    Public Const kiZverbindung As Short = 3
    Public Const kiIverbindung As Short = 4
    ''' <summary>
    ''' kiEinheitLfm is 5 while Enu_EinheitTyp.enuTypLaenge is 2, so these unit codes cannot be cast
    ''' to that enum; only the piece value 1 coincides.
    ''' </summary>
    Public Const kiEinheitStck As Short = 1
    Public Const kiEinheitLfm As Short = 5
    Public Const kiInnerhalbProfilbreite As Short = 0
    Public Const kiAusserhalbProfilbreite As Short = 1
    Public Const kiEckigRundBld As Short = 1
    Public Const kiEckigRundFlg As Short = 2
    Public Const kiEckigRundEinl As Short = 3
    Public Const kiBasisStulpFlg As Short = 0
    Public Const kiBasisStulpBld As Short = 1
    Public Const kiSetze As Short = 1
    Public Const kiHole As Short = 2
    Public Const kiAnzeigen As Short = 1
    Public Const kiBearbeiten As Short = 2
    Public Const kiZeichneFlgEinleger As Short = 0
    Public Const kiZeichneBldEinleger As Short = 1
    Public Const kiNichtGezoomt As Short = 0
    Public Const kiElementGezoomt As Short = 1
    Public Const kiFeldGezoomt As Short = 2
    Public Const kiSonstGezoomt As Short = 3
    Public Const kiGlasGezoomt As Short = 1
    Public Const kiSprfeldGezoomt As Short = 2
    Public Const kiSprRahmenGezoomt As Short = 3
    Public Const kiAnfang As Short = 1
    Public Const kiEnde As Short = 2
    Public Const kiStulpOben As Short = 1
    Public Const kiStulpUnten As Short = 2
    Public Const kiLinksOben As Short = 1
    Public Const kiRechtsUnten As Short = 2
    Public Const kiRasterAbstand As Short = 30
    Public Const kiRasterAbstandY50 As Short = 22
    ''' <summary>
    ''' This is the ratio of the two row spacings, 30 / 22 = 1.3636..., so a Y step of 22 on the Y50
    ''' grid multiplied by it gives the step of 30 on the normal grid.
    ''' </summary>
    Public Const keUmsetzungY As Single = 1.3636364F
    Public Const kiXStartRaster As Short = 50
    Public Const kiXStartRaster50 As Short = 34
    Public Const kiYStartRaster As Short = 30
    Public Const kiYStartRaster50 As Short = 79
    Public Const kiStaMainUngueltigerEntwurf As Short = 0
    Public Const kiStaMainBemassung As Short = 1
    Public Const kiStaMainBerechnung As Short = 2
    ''' <summary>
    ''' The Hl and Hq codes are two families that share some numbers, for example 80 for both Ev
    ''' codes and 52 for both BldEinl codes, so a value must be read together with its family. The
    ''' Hq values 11 to 100 equal the HolzQuer members of Enu_F1ListeSelektion, and Hl 21 and 22
    ''' equal its HolzLaengs members.
    ''' </summary>
    Public Const kiSSHlAufdInnen As Short = 12
    Public Const kiSSHlBldAussen As Short = 21
    Public Const kiSSHlBldInnen As Short = 22
    Public Const kiSSHlFlgAussen As Short = 31
    Public Const kiSSHlFlgInnen As Short = 32
    Public Const kiSSHlFlgVbAussen As Short = 40
    Public Const kiSSHlFlgEinl As Short = 51
    Public Const kiSSHlBldEinl As Short = 52
    Public Const kiSSHlEv As Short = 80
    Public Const kiSSHlSprRahAussen As Short = 121
    Public Const kiSSHlSprRahInnen As Short = 122
    Public Const kiSSHqAufd As Short = 11
    Public Const kiSSHqBld As Short = 20
    Public Const kiSSHqFlgEinl As Short = 50
    Public Const kiSSHqBldEinl As Short = 52
    Public Const kiSSHqFlg As Short = 60
    Public Const kiSSHqFlgVb As Short = 61
    Public Const kiSSHqEv As Short = 80
    Public Const kiSSHqPfosten As Short = 90
    Public Const kiSSHqRiegel As Short = 100
    Public Const kiSSHqSprAufgeklebt As Short = 110
    Public Const kiSSHqSprHolzAlu As Short = 111
    Public Const kiSSHqSprMassiv As Short = 112
    Public Const kiSSHqSprVorsatz As Short = 113
    Public Const kiSSHqSprRahmen As Short = 122
    Public Const kiSSHqSegment As Short = 300
    ''' <summary>
    ''' The corner connection codes are distinct powers of two from 1 to 256, so several fit in one
    ''' Short with Or; all nine together give 511.
    ''' </summary>
    Public Const kiSSKEckVbStandard As Short = 1
    Public Const kiSSKEckVbGSGK As Short = 2
    Public Const kiSSKEckVbSD As Short = 4
    Public Const kiSSKEckVbGSFGKF As Short = 8
    Public Const kiSSKEckVbWSWSV As Short = 16
    Public Const kiSSKEckVbKS As Short = 32
    Public Const kiSSKEckVbKSV As Short = 64
    Public Const kiSSKEckVbLSLK As Short = 128
    Public Const kiSSKEckVbHDHZ As Short = 256
    Public Const kiFeldNormal As Short = 0
    Public Const kiFeldVerbund As Short = 1
    Public Const kiFeldFib As Short = 2
    ''' <summary>
    ''' Fixed to True, so every If on this constant takes its True branch.
    ''' </summary>
    Public Const kbBreiteAendernOkBeiHolzGekoppelt As Boolean = True
    ''' <summary>
    ''' WM_COPYDATA, PM_NOREMOVE and PM_REMOVE carry their standard Win32 values for message passing
    ''' and PeekMessage. The two custom messages 1281 and 1282 are WM_USER (1024) plus 257 and 258,
    ''' which puts them in the range Windows leaves to applications.
    ''' </summary>
    Public Const WM_COPYDATA As Integer = 74
    Public Const PM_NOREMOVE As Integer = 0
    Public Const PM_REMOVE As Integer = 1
    Public Const REQUESTEDPARAM_MODE_TEXTFILE As String = "FileOnly"
    Public Const WM_REQUESTMSG As Integer = 1281
    Public Const WM_CONTROL_MESSAGE As Integer = 1282
    Public Const kbEinstandFlg As Boolean = True
    Public Const kbChinaVersion As Boolean = True
    ''' <summary>
    ''' File kinds are numbered 1 to 15 without gaps, so they can index a one-based array of 15
    ''' entries.
    ''' </summary>
    Public Const kiOpen_GMK As Short = 1
    Public Const kiOpen_LSB As Short = 2
    Public Const kiOpen_LSD As Short = 3
    Public Const kiOpen_LSE As Short = 4
    Public Const kiOpen_LSG As Short = 5
    Public Const kiOpen_LSM As Short = 6
    Public Const kiOpen_LSP As Short = 7
    Public Const kiOpen_LSR As Short = 8
    Public Const kiOpen_LZW As Short = 9
    Public Const kiOpen_QUS As Short = 10
    Public Const kiOpen_SKO As Short = 11
    Public Const kiOpen_SK1 As Short = 12
    Public Const kiOpen_SUM As Short = 13
    Public Const kiOpen_ZEI As Short = 14
    Public Const kiOpen_UMR As Short = 15
    Public Const kiSumDateiLaenge As Short = 2200
    ''' <summary>
    ''' Numbering runs from 0 to 8 and then jumps to 14 and 16, so these codes do not form a dense
    ''' index.
    ''' </summary>
    Public Const kiVglKunst As Short = 0
    Public Const kiVglHolz As Short = 1
    Public Const kiVglHolzAllg As Short = 2
    Public Const kiVglGlas As Short = 3
    Public Const kiVglKantel As Short = 4
    Public Const kiVglMatPrListe As Short = 5
    Public Const kiVglGlasStd As Short = 6
    Public Const kiVglRolladen As Short = 7
    Public Const kiVglHolzSH1 As Short = 8
    Public Const kiVglGlasGL1 As Short = 14
    Public Const kiVglEntwDueb As Short = 16
    Public Const kiBgrpLageInnen As Short = 0
    Public Const kiBgrpLageAussen As Short = 1
    Public Const kiBgrpLageFalz As Short = 2
    Public Const kiBgrpLageAussenSeite As Short = 3
    Public Const kiBgrpLageInnenSeite As Short = 4
    Public Const kiBgrpArtGruppenprofil As Short = 0
    Public Const kiBgrpArtSchalenprofil As Short = 1
    Public Const kiBgrpArtPivotAussen As Short = 3
    Public Const kiBgrpArtPivotInnen As Short = 4
    Public Const kiBgrpBezugARU As Short = 0
    Public Const kiBgrpBezugILO As Short = 1
    Public Const kiLieferArtAufd As Short = 0
    Public Const kiLieferArtKopp As Short = 1
    Public Const kiLieferArtZusProf As Short = 2
    Public Const kiLieferArtGlas As Short = 3
    Public Const kiLieferArtGlasLeiste As Short = 4
    Public Const kiLieferArtRollFuehr As Short = 5
    Public Const kiLieferArtRollAufsatzZusatz As Short = 6
    Public Const kiLieferArtRollAbrollFlatter As Short = 7
    Public Const kiLieferArtRollKasten As Short = 8
    Public Const kiLieferArtRollPanzer As Short = 9
    Public Const kiLieferArtJalousie As Short = 10
    Public Const kiLieferArtFliegengitter As Short = 11
    Public Const kiLieferArtGlasFib As Short = 12
    Public Const kiLieferArtGlasLeisteFib As Short = 13
    Public Const kiLieferArtPanel As Short = 14
    Public Const kiLieferArtPanelFib As Short = 15
    Public Const kiLieferArtPanelLeiste As Short = 16
    Public Const kiLieferArtPanelLeisteFib As Short = 17
    Public Const kiServiceBesSer As Short = 0
    Public Const kiServiceCadSer As Short = 1
    Public Const kiServiceBesGui As Short = 2
    Public Const kiServiceCadGui As Short = 3
    Public Const kiServiceKonBez As Short = 4
    Public Const kiServiceKunst As Short = 5
    Public Const kiServiceJF As Short = 6
    Public Const kiServiceMatPr As Short = 7
    Public Const kiServiceDruText As Short = 8
    Public Const kiErrFehler As Short = 1
    Public Const kiErrWarnung As Short = 2
    Public Const kiErrHinweis As Short = 3
    Public Const kiDiAaDuebelSys As Short = 0
    Public Const kiDiAaEntwSys As Short = 1
    Public Const kiDiAaFlgSys As Short = 2
    Public Const kiDiAaFlgSysFib As Short = 3
    Public Const kiDiAaAussenProf As Short = 3
    Public Const kiDiAaAussenProfLinks As Short = 4
    Public Const kiDiAaAussenProfOben As Short = 5
    Public Const kiDiAaAussenProfRechts As Short = 6
    Public Const kiDiAaAussenProfUnten As Short = 7
    Public Const kiDiAaSprosseW As Short = 8
    Public Const kiDiAaSprosseS As Short = 9
    Public Const kiDiAaStdGlas As Short = 10
    Public Const kiDiAaStdGlasVb As Short = 11
    Public Const kiDiAaStdGlasFib As Short = 12
    Public Const kiDiAaSonderGlas As Short = 13
    Public Const kiDiAaSonderGlasFib As Short = 14
    Public Const kiDiAaSandwich As Short = 15
    Public Const kiDiAaSandwichFib As Short = 16
    Public Const kiDiAaRollSys As Short = 17
    Public Const kiDiAaAnsOben As Short = 18
    Public Const kiDiAaAnsUnten As Short = 19
    Public Const kiDiAaKastenSys As Short = 20
    Public Const kiDiAaPanzerSys As Short = 21
    Public Const kiDiAaBedienSys As Short = 22
    Public Const kiDiAaProduktLieferant As Short = 23
    Public Const kiDiAaProduktLieferantVb As Short = 24
    Public Const kiDiAaProduktLieferantFib As Short = 25
    Public Const kiDiAaFlgSysVar As Short = 26
    Public Const kiDiAaFlgSysVarFib As Short = 27
    Public Const kiDiAaGlasTyp6 As Short = 28
    ''' <summary>
    ''' The replacement options are powers of two up to 1024 and combine with Or; for example,
    ''' kiDiAaVonErsetzen Or kiDiAaLeerErsetzen gives 24. Each of the three NotChanged flags is one
    ''' eighth of its plain partner, as with 1 against 8.
    ''' </summary>
    Public Const kiDiAaVonErsetzenNotChanged As Short = 1
    Public Const kiDiAaLeerErsetzenNotChanged As Short = 2
    Public Const kiDiAaAlleErsetzenNotChanged As Short = 4
    Public Const kiDiAaVonErsetzen As Short = 8
    Public Const kiDiAaLeerErsetzen As Short = 16
    Public Const kiDiAaAlleErsetzen As Short = 32
    Public Const kiDiAaErsetzeRollSonst As Short = 64
    Public Const kiDiAaErsetzeObenRollSonst As Short = 128
    Public Const kiDiAaErsetzeUntenDaten As Short = 256
    Public Const kiDiAaSetzePrfSprFeld As Short = 512
    Public Const kiDiAaSetzePrfGlasWiener As Short = 1024
    Public Const kiWinkelBzglWaagerechte As Short = 1
    Public Const kiWinkelBzglSeite As Short = 2
    Public Const kiVstKoppUeb As Short = 1
    Public Const kiVstBlendrahmen As Short = 2
    Public Const kiVstPfSys As Short = 3
    Public Const kiVstPfRie As Short = 4
    Public Const kiVstStulp As Short = 5
    Public Const kiVstFluegel As Short = 6
    Public Const kiVstSprosse As Short = 7
    Public Const kiVstAufdopplung As Short = 8
    Public Const kiVstEinleger As Short = 9
    Public Const kiVstKoppTeil As Short = 10
    Public Const kiVstPfSysTeil As Short = 11
    Public Const kiVstZusAufd As Short = 12
    Public Const kiVstStulpZus As Short = 13
    Public Const kiVstSprRahmen As Short = 14
    Public Const kiVstZusEinl As Short = 15
    ''' <summary>
    ''' These three values, like the kiVstSandwich group further down, are powers of two that can be
    ''' used as flag sets, unlike neighbouring kiVst groups that count 1, 2, 3.
    ''' </summary>
    Public Const kiVstFlgUnten As Short = 1
    Public Const kiVstBldOben As Short = 2
    Public Const kiVstBldObenMitRolladen As Short = 4
    Public Const kiVstVerbPfosten As Short = 1
    Public Const kiVstVerbSprosse As Short = 2
    Public Const kiVstSandwich As Short = 1
    Public Const kiVstGlasprodukt As Short = 2
    Public Const kiVstFuellung As Short = 4
    Public Const kiVstFF As Short = 8
    Public Const kiVstStdglas As Short = 16
    Public Const kiVstFlgGrDiaStandard As Short = 0
    Public Const kiVstFlgGrDiaStulp As Short = 1
    Public Const kiVstFlgGrDiaSonstige As Short = 2
    Public Const kiVstFlgGrDiaLzTechKenn As Short = 0
    Public Const kiVstFlgGrDiaLzAusfGrp As Short = 1
    Public Const kiVstFlgProfileAnpassen As Short = 0
    Public Const kiVstIxIyNichtWeiterVerstaerken As Short = 2
    ''' <summary>
    ''' The aluminium value is one third of klVstEmodul, so under these constants an aluminium
    ''' section needs three times the moment of inertia to reach the same stiffness.
    ''' </summary>
    Public Const klVstEmodul As Integer = 210000
    Public Const klVstEmodulAlu As Integer = 70000
    Public Const keVstSpezGewichtGlas As Double = 0.00025
    Public Const kiF1HpProfil As Short = 0
    Public Const kiF1HpProfilVariante As Short = 1
    Public Const kiF1HpProfilBaugruppe As Short = 2
End Module
