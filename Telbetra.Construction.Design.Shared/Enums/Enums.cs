namespace Telbetra.Construction.Design.Shared.Enums
{
    /// <summary>
    /// Panes of the status bar.
    /// </summary>
    public enum Enu_Statuszeile
    {
        TEXT = 0,
        DATEINAME = 1
    }

    /// <summary>
    /// Images of the program image list that the status bar shows.
    /// </summary>
    public enum Enu_ImageNrProg
    {
        IconProgrammeCut = 46,
        IconProgrammeUncut = 13
    }

    /// <summary>
    /// Groups of the overview toolbar.
    /// </summary>
    public enum Enu_Uebersicht
    {
        UEBERSICHT_DATEIEN = 1
    }

    /// <summary>
    /// Entries of the colour table.
    /// </summary>
    public enum Enu_Grundfarben
    {
        glasauswahl_3dS2 = 5
    }

    /// <summary>
    /// Indexes of the tab pages (screens).
    /// </summary>
    public static class TabPageBildschirm
    {
        public const int ctlCAD = 11;
    }
}
