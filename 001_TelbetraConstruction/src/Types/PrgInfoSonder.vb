Namespace Types

''' <summary>
''' Special version flags are held as separate Boolean properties rather than bits, and all start
''' False. Nothing in this class packs them into a bit mask or reads them from one.
''' </summary>
Public NotInheritable Class PrgInfoSonder
  'Das ist eine globale Variable in der PBR. Wir verwirklichen sie als Eigenschaft.
  '% PrgInfo.Sonder  - Sonderversion des Programms nach übernommener Initialisierung
  '% bit 0 (1) - Modulfalzabruf aktiv
  '% bit 1 (2) - Tischler-Handel
  '% bit 2 (4) - für Rolladen-Sonder
  '% bit 3 (8) - für Maico Win
  '% bit 4 (16) - Schreiben von CAD und emf-Datei
  '% bit 5 (32) - Zugriffsverfahren inkl. Aufdopplung
  '% bit 6 (64) - Beschlagsfalz Auflage 7.0.1c Seite 167 Absatz 1.1

  Public Property bNutFalzAktiv() As Boolean

  Public Property bSprBerechHandel() As Boolean

  Public Property bRolladenSonder() As Boolean

  Public Property bMaicoWin() As Boolean

  Public Property bCadEmf() As Boolean

  Public Property bZugriffInklAufdopplung() As Boolean

  Public Property bBeschlagsfalzSonder() As Boolean

#Region "Constructors (1)"

  Public Sub New()
  End Sub

#End Region

End Class

End Namespace
