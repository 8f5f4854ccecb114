' Declares the module-level constants and the unsized arrays and flags that every routine of the
' erf635 module shares as common state.
Imports System.Math
Imports Telbetra.Construction.Types

Partial Public Module erf635
    Private Const klModul As Short = 6187
    ''' <summary>
    ''' Equals klModul times 1000, so 6187 becomes 6187000.
    ''' </summary>
    Private Const klModulID As Int32 = 6187000

#Region " allgemeine private Funktionen und Konstanten "
    ''' <summary>
    ''' Thirteen consecutive indices from 0 to 12, so an array dimensioned to 12 holds one slot per
    ''' named point.
    ''' </summary>
    Private Const kiPunktO As Short = 0
    Private Const kiPunktA As Short = 1
    Private Const kiPunktB As Short = 2
    Private Const kiPunktC As Short = 3
    Private Const kiPunktD1 As Short = 4
    Private Const kiPunktE1 As Short = 5
    Private Const kiPunktF1 As Short = 6
    Private Const kiPunktD2 As Short = 7
    Private Const kiPunktE2 As Short = 8
    Private Const kiPunktF2 As Short = 9
    Private Const kiPunktM1 As Short = 10
    Private Const kiPunktM2 As Short = 11
    Private Const kiPunktM3 As Short = 12
#End Region
#Region "Fckja"
    Private Const kiLageLinks As Short = 0
    Private Const kiLageRechts As Short = 1
    Private Const kiLageAnfang As Short = 0
    Private Const kiLageEnde As Short = 1
    ''' <summary>
    ''' Each later case is a distinct power of two, so cases combine with Or and test with And; case
    ''' 00 has no bit of its own.
    ''' </summary>
    Private Const kiBitFall00 As Short = 0
    Private Const kiBitFall10 As Short = 1
    Private Const kiBitFall01 As Short = 2
    Private Const kiBitFall11 As Short = 4
    Private Const kiBitFall20 As Short = 8
    Private Const kiBitFall02 As Short = 16
    Private Const kiBitFall21 As Short = 32
    Private Const kiBitFall12 As Short = 64
    Private Const kiBitFallyy As Short = 128
    ''' <summary>
    ''' 255 is the sum of the case bits 1 through 128 and masks all of them at once.
    ''' </summary>
    Private Const kiBitFaelle As Short = 255
    Private Const kiBitLageAnfang As Short = 256
    Private Const kiBitLageEnde As Short = 512
    ''' <summary>
    ''' 768 is 256 plus 512, covering both position bits above the case bits.
    ''' </summary>
    Private Const kiBitLagenAE As Short = 768


    ''' <summary>
    ''' Declared without bounds, so each array is Nothing until ReDim gives it elements.
    ''' </summary>
    Private mtGebilde() As Gebilde
    Private mtLz() As GebildeLinienzug
    Private mtAktion() As GebildeAktion
    Private mtTeilAktion() As GebildeTeilAktion
    Private mtGlasAktion() As GebildeGlasAktion
    Private mtAnker() As GebildeAnkerpunkt
    Private mtSchnitteL() As GebildeSchnitte
    Private mtSchnitteR() As GebildeSchnitte
    Private mbNeue3fachKlinkschnittBerechnung As Boolean
    Private mb3fachKlinkschnittKommtVor As Boolean
#End Region

#Region "BDP/2 Sprossenberechnung"
    Private mtBSsprfeld() As Tsprossenfeldueberblick
    Private mtBSz() As Tgzaehler
    Private mtBSsprfeldseite() As Tsprossenfeldseite
    Private mtBSspr() As TEinzelSprosse
#End Region

#Region "HDP/2 Sprossenberechnung"
    Private mtHSsprfeld() As Hsprossenfeldueberblick
    Private mtHSsprfeldseite() As Tsprossenfeldseite
    Private mtHSspr() As HEinzelSprosse
#End Region

#Region "2fach Verglasung"
    ''' <summary>
    ''' Uses the same element types as mtGebilde, mtAktion, mtTeilAktion and mtGlasAktion, keeping a
    ''' second, separate set of those structures.
    ''' </summary>
    Private mt2Gebilde() As Gebilde
    Private mt2Aktion() As GebildeAktion
    Private mt2TeilAktion() As GebildeTeilAktion
    Private mt2GlasAktion() As GebildeGlasAktion
#End Region
End Module
