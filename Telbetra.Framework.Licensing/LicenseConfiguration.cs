namespace Telbetra.Framework.Licensing
{
    /// <summary>
    /// The keys of the licence values.
    /// </summary>
    public static class LicenseConfiguration
    {
        /// <summary>Keys of the 2D construction program.</summary>
        public static class Technik2d
        {
            /// <summary>Licence key HasGrooveRebateVariant.</summary>
            public const string HasGrooveRebateVariant = "Technik2d.HasGrooveRebateVariant";

            /// <summary>Licence key HasSashBarCalculationTrade.</summary>
            public const string HasSashBarCalculationTrade = "Technik2d.HasSashBarCalculationTrade";

            /// <summary>Licence key HasRollerShutterSpecialForm.</summary>
            public const string HasRollerShutterSpecialForm = "Technik2d.HasRollerShutterSpecialForm";

            /// <summary>Licence key HasWindowShapeSkewed.</summary>
            public const string HasWindowShapeSkewed = "Technik2d.HasWindowShapeSkewed";

            /// <summary>Licence key HasWindowShapeRounded.</summary>
            public const string HasWindowShapeRounded = "Technik2d.HasWindowShapeRounded";

            /// <summary>Licence key HasConstructionSafety.</summary>
            public const string HasConstructionSafety = "Technik2d.HasConstructionSafety";

            /// <summary>Licence key HasScantlingOptimization.</summary>
            public const string HasScantlingOptimization = "Technik2d.HasScantlingOptimization";

            /// <summary>Licence key HasScantlingCatalogue.</summary>
            public const string HasScantlingCatalogue = "Technik2d.HasScantlingCatalogue";

            /// <summary>Licence key HasCadInterface.</summary>
            public const string HasCadInterface = "Technik2d.HasCadInterface";

            /// <summary>Licence key HasCadSketches.</summary>
            public const string HasCadSketches = "Technik2d.HasCadSketches";

            /// <summary>Licence key HasEControl.</summary>
            public const string HasEControl = "Technik2d.HasEControl";

            /// <summary>Licence key HasFrontdoorLeafGenerator.</summary>
            public const string HasFrontdoorLeafGenerator = "Technik2d.HasFrontdoorLeafGenerator";

            /// <summary>Licence key HasRollerShutterDetailProfiles.</summary>
            public const string HasRollerShutterDetailProfiles = "Technik2d.HasRollerShutterDetailProfiles";

            /// <summary>Licence key FreieSprossen.</summary>
            public const string FreieSprossen = "Technik2d.FreieSprossen";

            /// <summary>Licence key HasDoorLeafFrame.</summary>
            public const string HasDoorLeafFrame = "Technik2d.HasDoorLeafFrame";

            /// <summary>Licence key PlasticsMaterialPrices.</summary>
            public const string PlasticsMaterialPrices = "Technik2d.PlasticsMaterialPrices";

            /// <summary>Licence key TeilFertigung.</summary>
            public const string TeilFertigung = "Technik2d.TeilFertigung";

            /// <summary>Licence key HasPivotWindow.</summary>
            public const string HasPivotWindow = "Technik2d.HasPivotWindow";

            /// <summary>Licence key bPreis_aus_Preistabellen.</summary>
            public const string bPreis_aus_Preistabellen = "Technik2d.bPreis_aus_Preistabellen";

            /// <summary>Licence key HasRollerShutters.</summary>
            public const string HasRollerShutters = "Technik2d.HasRollerShutters";

            /// <summary>Licence key HasMaterialTypeWood.</summary>
            public const string HasMaterialTypeWood = "Technik2d.HasMaterialTypeWood";

            /// <summary>Licence key HasMaterialTypeWoodAluminum.</summary>
            public const string HasMaterialTypeWoodAluminum = "Technik2d.HasMaterialTypeWoodAluminum";

            /// <summary>Licence key HasMaterialTypeAluminum.</summary>
            public const string HasMaterialTypeAluminum = "Technik2d.HasMaterialTypeAluminum";

            /// <summary>Licence key HasMaterialTypePlastics.</summary>
            public const string HasMaterialTypePlastics = "Technik2d.HasMaterialTypePlastics";

            /// <summary>Licence key HasMaterialTypeAluPlus.</summary>
            public const string HasMaterialTypeAluPlus = "Technik2d.HasMaterialTypeAluPlus";

            /// <summary>Licence key Specials.</summary>
            public const string Specials = "Technik2d.Specials";

            /// <summary>Licence key CadDataPreparation.</summary>
            public const string CadDataPreparation = "Technik2d.CadDataPreparation";

            /// <summary>Licence key FrontdoorPanelGenerator.</summary>
            public const string FrontdoorPanelGenerator = "Technik2d.FrontdoorPanelGenerator";
        }

        /// <summary>Keys common to all programs.</summary>
        public static class Common
        {
            /// <summary>Licence key UserInterfaceLanguages.</summary>
            public const string UserInterfaceLanguages = "Common.UserInterfaceLanguages";

            /// <summary>Licence key VersionConfiguration.</summary>
            public const string VersionConfiguration = "Common.VersionConfiguration";
        }
    }
}
