namespace Telbetra.Framework.Services.Tags
{
    /// <summary>
    /// Service ids of the roller shutter master data, carried by the gateway requests.
    /// </summary>
    public static class StammdatenRollladen
    {
        /// <summary>Connection at the top.</summary>
        public const int I32ServiceAnschlussOben = 1;
        /// <summary>Connection at the bottom.</summary>
        public const int I32ServiceAnschlussUnten = 2;
        /// <summary>Roller shutter system.</summary>
        public const int I32ServiceRollladensystem = 3;
        /// <summary>Roller shutter profile.</summary>
        public const int I32ServiceRollladenprofil = 4;
        /// <summary>Roller shutter strip.</summary>
        public const int I32ServiceRollladenleiste = 5;
        /// <summary>Curtain system.</summary>
        public const int I32ServicePanzersystem = 6;
        /// <summary>Curtain profiles.</summary>
        public const int I32ServicePanzerprofilePanzer = 7;
        /// <summary>Box system.</summary>
        public const int I32ServiceKastensystem = 8;
        /// <summary>Box profiles.</summary>
        public const int I32ServiceKastenprofileKasten = 9;
        /// <summary>Box colour.</summary>
        public const int I32ServiceKastenRGB = 10;
        /// <summary>Operating system.</summary>
        public const int I32ServiceBediensystem = 11;
        /// <summary>Profile design.</summary>
        public const int I32ServiceAusfuehrungProfil = 12;
        /// <summary>Design number of the additional profile.</summary>
        public const int I32ServiceAusfNrZusatzprofil = 13;
    }

    /// <summary>
    /// Ids of the glass master data.
    /// </summary>
    public static class StammdatenGlas
    {
        /// <summary>Base glass kind: laminated.</summary>
        public const int I32BasisGlasArtVerbund = 1;
        /// <summary>Base glass kind: laminated ornamental.</summary>
        public const int I32BasisGlasArtOrnamentVerbund = 2;
    }

    /// <summary>
    /// Type bit conditions.
    /// </summary>
    public static class TypeBitBedingung
    {
        /// <summary>No safety condition.</summary>
        public const int AB_SICHER_NO = 0;
    }
}
