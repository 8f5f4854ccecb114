namespace Telbetra.Construction.Design.Forms.Common
{
    /// <summary>
    /// Numbers of the sub-parts of the outline input (tab 1), as asked with Callbacks.Modul_Initialisiert.
    /// </summary>
    public static class ModulConstants
    {
        public const short TPFM_Bildeingabe = 130;
        public const short SECK_Bildfeld_Sitz_Hilfsfeld = 140;
        public const short PGNV_Kuerzung = 150;
        public const short FP4U_Prufsystem = 160;
        public const short CAD4U_Ausgabe = 170;
    }
}
