namespace Telbetra.Construction.Design.Forms.Command
{
    //z.B. m_EnuCmdCategory = Enu_CmdCategory.Design;
    public enum EnuCommandCategory
    {
        /// <summary>
        /// None is 0, so a default-initialised field of this type holds None.
        /// </summary>
        None = 0, //Initialisierungswert

        //Die Ids MUESSEN mit IdCOMMON_CMD_B_Uebersicht ... übereinstimmen
        //Gleich mit StrA728_PanelUebersicht, da Test mit index in dieses REsource erfolgt
        Overview = 20731, //Cmd_COMMON_CAT__B_Uebersicht__Id
        /// <summary>
        /// Overview to AdditionalUnit run from 20731 to 20739 with no gaps. For example, Design
        /// minus Overview is 7; inserting a value inside this run shifts every later offset.
        /// </summary>
        Measurement = 20732, //Cmd_COMMON_CAT__B_Ausmass__Id
        Frame = 20733, //Cmd_COMMON_CAT__B_Rahmen__Id
        Sash = 20734, //Cmd_COMMON_CAT__B_Fluegel__Id
        Fitting = 20735, //Cmd_COMMON_CAT__B_Beschlag__Id
        Panel = 20736, //Cmd_COMMON_CAT__B_Fuellungen__Id
        SashBar = 20737, //Cmd_COMMON_CAT__B_Sprossen__Id
        Design = 20738, //Cmd_COMMON_CAT__B_Entwurf__Id

        AdditionalUnit = 20739, //Cmd_COMMON_CAT__B_Anbau__Id


        //Die Ids MUESSEN mit IdCOMMON_CMD_COMBO_PartnerTyp ... übereinstimmen
        TradeType = 20760, //Cmd_COMMON_CAT__COMBO_PartnerTyp__Id
        /// <summary>
        /// TradeType and ConstructionReference are 20760 and 20761, which leaves 20740 to 20759
        /// unused between the two groups.
        /// </summary>
        ConstructionReference = 20761, //Cmd_COMMON_CAT__COMBO_Bemassung__Id

        /// <summary>
        /// CADRibbon, CADEditing and K3Tec3D continue this second run up to 20764.
        /// </summary>
        CADRibbon = 20762, //Cmd_COMMON_CAT__CAD_Ribbon__Id
        CADEditing = 20763, //Cmd_COMMON_CAT__CAD_Editing__Id
        K3Tec3D = 20764, //Cmd_COMMON_CAT__K3Tec_3D__Id
    }

    /// <summary>
    /// There is no None member, so a default value of this type is 0 and matches no named member.
    /// The values run from 8730 to 8741 with no gaps.
    /// </summary>
    public enum EnuCommand3d
    {
        ShowParameter = 8730, //Cmd_Show3D_Parameter__Id
        ShowItemList = 8731, //Cmd_Show3D_ItemList__Id
        ShowWarnings = 8732, //Cmd_Show3D_Warnings__Id
        Show3d = 8733, //Cmd_Show3D_Show3D__Id
        SelectEdge = 8734, //Cmd_Show3D_SelectEdge__Id
        SelectNode = 8735, //Cmd_Show3D_SelectNode__Id
        SelectFilling = 8736, //Cmd_Show3D_SelectFilling__Id
        FrameVisible = 8737,
        SashVisible = 8738,
        HelperDrawing = 8739,
        GlassVisible = 8740,
        Intersections = 8741
    }

    //z.B. m_EnuCmdAdditionalUnit = Enu_CmdAdditionalUnit.ChooserComboBox;
    public enum EnuCommandAdditionalUnit
    {
        /// <summary>
        /// Within this file no number is used by two enums. The ranges interleave, so a new value
        /// must be checked against all of them.
        /// </summary>
        None = 0, //Initialisierungswert

        /// <summary>
        /// The values rise from 8210 in declaration order.
        /// </summary>
        ChooserComboBox = 8210, //Cmd_Anbau_ChooserComboBox__Id
        DiscardAllModifications = 8211, //Cmd_Anbau_DiscardAllModi__Id
        CopyLine = 8212, //Cmd_Anbau_CopyLine__Id
        TakeOverLine = 8213, //Cmd_Anbau_TakeOverLine__Id
        DeleteSelection = 8214, //Cmd_Anbau_DeleteSelection__Id
        OpenAllLevels = 8215, //Cmd_Anbau_OpenAll__Id
        CloseAllLevels = 8216, //Cmd_Anbau_CloseAll__Id
        OpenSelectedLevels = 8217, //Cmd_Anbau_OpenSelected__Id
        CloseSelectedLevels = 8218, //Cmd_Anbau_CloseSelected__Id
        F4List = 8219, //Cmd_Anbau_F4List__Id
        UpperZoomLevel = 8220, //Cmd_Anbau_UpperZoom__Id
        LowerZoomLevel = 8221, //Cmd_Anbau_LowerZoom__Id
        SystemData = 8222, //Cmd_Anbau_SystemData__Id
        ConnectionTop = 8223, //Cmd_Anbau_ConnectionTop__Id
        ConnectionBottom = 8224, //Cmd_Anbau_ConnectionBottom__Id
        BoxShutterFragmentation = 8225, //Cmd_Anbau_BoxShutterFrag__Id
        ShutterGlides = 8226, //Cmd_Anbau_ShutterGlides__Id
        Appliance = 8227, //Cmd_Anbau_Appliance__Id
        Box = 8228, //Cmd_Anbau_Box__Id
        ShutterBlind = 8229, //Cmd_Anbau_ShutterBlind__Id
        DimensionEntry = 8230, //Cmd_Anbau_DimensionEntry__Id
        AttachmentAdditionalProfile = 8231, //Cmd_Anbau_AttachmentAdditionalProfile__Id
        EditJF = 8232, //Cmd_Anbau_EditJF__Id
        ShutterInformation = 8233, //Cmd_Anbau_ShutterInformation__Id
        AccumulateFromShutterSel = 8234, //Cmd_Anbau_AccumulateFromShutterSel__Id
        DetailSketch = 8235, //Cmd_Anbau_DetailSketch__Id
        ChangeSketchShutterWidthHeight = 8236, //Cmd_Anbau_ChangeSketchShutterWidthHeight__Id
        EvaluateDefault = 8237,//Cmd_Anbau_EvaluateDefault__Id
        DimensionReferenceComboBox = 8238, //Cmd_Anbau_DimensionReferenceComboBox__Id
        /// <summary>
        /// 8239 is skipped, so FocusChange is 8240 rather than the value right after
        /// DimensionReferenceComboBox.
        /// </summary>
        FocusChange = 8240 //Cmd_Anbau_FocusChange__Id
    }

    //z.B. m_EnuCmdOptions = Enu_CmdOptions.ExistentColorAdjustment;
    public enum EnuCommandOptions
    {
        None = 0, //Initialisierungswert
        ColorAdjustment = 8300, //Cmd_OPTIONS_ColorAdjustment__Id
        AdditionalInfoForGraphic = 8301, //Cmd_OPTIONS_AdditionalInfoForGraphic__Id
        ColoredProfiles = 8302, //Cmd_OPTIONS_ColoredProfiles__Id
        ProfileColorFromMasterData = 8303, //Cmd_OPTIONS_ProfileColorFromMasterData__Id
        DezimalPlaceInMeasure = 8304, //Cmd_OPTIONS_DezimalPlaceInMeasure__Id
        /// <summary>
        /// DezimalPlaceInMeasure_n is 8280 plus n, so _2 is 8282. These values lie below their
        /// parent 8304 and are declared after it; declaration order is not numeric order here.
        /// </summary>
        DezimalPlaceInMeasure_0 = 8280, //Cmd_OPTIONS_DezimalPlaceInMeasure_0__Id
        DezimalPlaceInMeasure_1 = 8281, //Cmd_OPTIONS_DezimalPlaceInMeasure_1__Id
        DezimalPlaceInMeasure_2 = 8282, //Cmd_OPTIONS_DezimalPlaceInMeasure_2__Id
        MeasureFontFormat = 8305, //Cmd_OPTIONS_MeasureFontFormat__Id
        SmallDimensionFont = 8306, //Cmd_OPTIONS_SmallDimensionFont__Id
        SizeOfTelbetraClickOnPoint = 8307, //Cmd_OPTIONS_SizeOfTelbetraClickOnPoint__Id
        /// <summary>
        /// SizeOfTelbetraClickOnPoint_nPixel is 8281 plus n, so 4Pixel is 8285 and 8Pixel is 8289.
        /// </summary>
        SizeOfTelbetraClickOnPoint_2Pixel = 8283, //Cmd_OPTIONS_SizeOfTelbetraClickOnPoint_2Pixel__Id
        SizeOfTelbetraClickOnPoint_3Pixel = 8284, //Cmd_OPTIONS_SizeOfTelbetraClickOnPoint_3Pixel__Id
        SizeOfTelbetraClickOnPoint_4Pixel = 8285, //Cmd_OPTIONS_SizeOfTelbetraClickOnPoint_4Pixel__Id
        SizeOfTelbetraClickOnPoint_5Pixel = 8286, //Cmd_OPTIONS_SizeOfTelbetraClickOnPoint_5Pixel__Id
        SizeOfTelbetraClickOnPoint_6Pixel = 8287, //Cmd_OPTIONS_SizeOfTelbetraClickOnPoint_6Pixel__Id
        SizeOfTelbetraClickOnPoint_7Pixel = 8288, //Cmd_OPTIONS_SizeOfTelbetraClickOnPoint_7Pixel__Id
        SizeOfTelbetraClickOnPoint_8Pixel = 8289, //Cmd_OPTIONS_SizeOfTelbetraClickOnPoint_8Pixel__Id
        DisplayStatusMessage = 8308, //Cmd_OPTIONS_DisplayStatusMessage__Id
        DSM_OnlyInAbandonTheItem = 8309, //Cmd_OPTIONS_DSM_OnlyInAbandonTheItem__Id
        DSM_AbandonedTheInputArea = 8310, //Cmd_OPTIONS_DSMAbandonedTheInputArea__Id
        DSM_Immediatly = 8311, //Cmd_OPTIONS_DSM_Immediatly__Id
        HotkeysNumberingInLayout = 8312, //Cmd_OPTIONS_HotkeysNumberingInLayout__Id
        StatusFittingsWhenReady = 8313, //Cmd_OPTIONS_StatusFittingsWhenReady__Id
        StatusWithChangeOfRebate = 8314, //Cmd_OPTIONS_StatusWithChangeOfRebate__Id
        DisplayWithoutCorrectMeasures = 8315, //Cmd_OPTIONS_DisplayWithoutCorrectMeasures__Id
        StandardViewAluminiumIsOutside = 8316, //Cmd_OPTIONS_3DStandard_Alu_auAussen__Id
        StandardViewTimberIsOutside = 8317, //Cmd_OPTIONS_3DStandard_Holz_auAussen__Id
        StandardViewPVCIsOutside = 8318, //Cmd_OPTIONS_3DStandard_PVC_auAussen__Id
        StandardViewTimberAluIsOutside = 8319,//Cmd_OPTIONS_3DStandard_Holz_Alu_auAussen__Id
        /// <summary>
        /// This member is 8326 even though it is declared before 8320. 8322 is unused.
        /// </summary>
        StandardViewAluminiumPlusIsOutside = 8326,//Cmd_OPTIONS_3DStandard_Alu_extrem_auAussen__Id
        RecordedFromTheOutsideView = 8320, //Cmd_OPTIONS_RecordedFromTheOutsideView__Id
        PrintTextsInChooseLists = 8321, //Cmd_OPTIONS_PrintTextsInChooseLists__Id
        DimensionViewInInch = 8323, //Cmd_OPTIONS_DimensionViewInInch__Id
        OnlyActiveCommandsVisible = 8324, //Cmd_OPTIONS_OnlyActiveCommandsVisible__Id
        DimensionViewInFootInch = 8325, //Cmd_OPTIONS_DimensionViewInFootInch__Id
        /// <summary>
        /// The CAD options run from 8384 to 8390 with 8388 unused. 8380 to 8383 belong to
        /// EnuCommandList.
        /// </summary>
        CAD = 8384, //Cmd_OPTIONS_CAD__Id
        CADTopToolbarVisible = 8385, //Cmd_OPTIONS_CADTopToolbarVisible__Id
        CADLeftToolbarVisible = 8386, //Cmd_OPTIONS_CADLeftToolbarVisible__Id
        CADBottomToolbarVisible = 8387, //Cmd_OPTIONS_CADBottomToolbarVisible__Id
        CADSketchIntegrated = 8389, //Cmd_OPTIONS_CADSketchIntegrated__Id
        CADClickFocus2Input = 8390,  //Cmd_OPTIONS_CADClickFocus2Input__Id

        /// <summary>
        /// 50313 lies far outside the 8000 range used by every other member here.
        /// </summary>
        CustomiveView = 50313, //Cmd_OPTIONS_CustomizeView__Id
    }

    /// <summary>
    /// EnuCommandDimension
    /// </summary>
    public enum EnuCommandDimension
    {
        /// <summary>
        /// The members run from 8031 to 8055, between EnuCommandLayout's 8030 and 8056.
        /// SashOutsideDivide is the exception at 8246, between EnuCommandFrame's 8242 and 8257.
        /// </summary>
        None = 0, //Initialisierungswert

        //bisher: Dim_Ersetzen
        AllNew = 8031, //Cmd_Dim_AllNew__Id

        //bisher: Dim_RInnen
        FrameOutside = 8032, //Cmd_Dim_FrameOutside__Id

        //bisher: Dim_RMass
        RoughClearance = 8033, //Cmd_Dim_RMass__Id

        //bisher: Dim_Rohbau
        Rough = 8034, //Cmd_Dim_Rohbau__Id

        //bisher: Dim_IFHoehe
        ClearanceWithOverlap = 8035, //Cmd_Dim_ClearanceWithOverlap__Id

        //bisher: Dim_RTeilung
        FrameAxisDivide = 8036, //Cmd_Dim_FrameAxisDivide__Id

        //bisher: Dim_|Teilung
        FrameClearanceDivide = 8037, //Cmd_Dim_FrameClearanceDivide__Id

        //bisher: Dim_FMasse
        SashClearanceDivide = 8038, //Cmd_Dim_SashClearanceDivide__Id

        //bisher: Dim_S-Teilung
        SashBarDivide = 8039, //Cmd_Dim_SashBarDivide__Id

        //bisher: Dim_E-Teilung
        FalsMullionDivide = 8040, //Cmd_Dim_FalsMullionDivide__Id

        //bisher: Dim_FluegelAussen
        SashOutsideDivide = 8246, //Cmd_Dim_FluegelAussen__Id

        //bisher: Dim_Restteilung
        DivideRemainingInputs = 8041, //Cmd_Dim_DivideRemainingInputs__Id

        //bisher: Dim_GleicheTeilungAufheben
        SuspendSamePartition = 8042, //Cmd_Dim_SuspendSamePartition__Id

        //bisher: Dim_Stich
        RiseHeight = 8043, //Cmd_Dim_Stich__Id

        //bisher: Dim_Radius
        Radius = 8044, //Cmd_Dim_Radius__Id

        //bisher: Dim_Punkt3
        ThirdArchPoint = 8045, //Cmd_Dim_ThirdArchPoint // Kreis-/Ellipsenpunkt zwischen Start und Ende

        //bisher: Dim_AufAchseSetzen
        SetOnAxis = 8046, //Cmd_Dim_AufAchseSetzen__Id

        //bisher: Dim_NeueTeilungAuswahl
        DivideLevel = 8047, //Cmd_Dim_NeueTeilungAuswahl__Id

        //bisher: Dim_ParalleleAnstreben
        AimAtParallel = 8048, //Cmd_Dim_ParalleleAnstreben__Id

        //bisher: Dim_SchraegeVerlaengern
        ExtendSlantedMullion = 8049, //Cmd_Dim_SchraegeVerlaengern__Id

        //bisher: Dim_Bezug
        DimReference = 8050, //Cmd_Dim_Bezug__Id

        //bisher: Ausm_EdgeSeite
        MeasurementEdgeSide = 8051, //Cmd_Dim_EdgeSeite

        //bisher: Ausm_EdgeRahmen
        MeasurementEdgeFrame = 8052, //Cmd_Dim_EdgeRahmen

        //bisher: Dim_BildHoch
        PageUp = 8053, //Cmd_Dim_BildHoch__Id

        //bisher: Dim_BildRunter
        PageDown = 8054, //Cmd_Dim_BildRunter__Id

        //bisher: Dim_Einstellungen
        Settings = 8055, //Cmd_Dim_Einstellungen__Id
    }

    /// <summary>
    /// EnuCommandDrawWnd
    /// </summary>
    public enum EnuCommandDrawWnd
    {
        //bisher: Dim_WndGesamt
        SetView = 8800, //Cmd_DRAWWND_Dim_WndGesamt

        //bisher: Dim_WndPlatz
        FullView = 8801, //Cmd_DRAWWND_Dim_WndPlatz

        //bisher: Dim_WndDrehen
        Rotate = 8901, //Cmd_DRAWWND_Dim_WndDrehen

        //bisher: Dim_WndDrehen3d
        Rotate3d = 8902, //Cmd_DRAWWND_Dim_WndDrehen3d

        //bisher: Dim_WndVerschieben
        Move = 8903, //Cmd_DRAWWND_Dim_WndVerschieben

        //bisher: Dim_WndZoomM
        ZoomM = 8904, //Cmd_DRAWWND_Dim_WndZoomM

        //bisher: Dim_WndUndo
        Undo = 8960, //Cmd_DRAWWND_Dim_WndUndo

        //bisher: Dim_WndRedo
        Redo = 8961, //Cmd_DRAWWND_Dim_WndRedo
    }

    /// <summary>
    /// EnuCommandConstructionRef
    /// </summary>
    public enum EnuCommandConstructionRef
    {
        /// <summary>
        /// 8260 to 8269 with no gaps, directly after EnuCommandFrame's 8257 and before
        /// EnuCommandOptions' 8280.
        /// </summary>
        None = 0, //Initialisierungswert

        DiscardAllModifications = 8260, //Cmd_Cons_Ref_DiscardAllModi__Id
        OpenAllLevels           = 8261, //Cmd_Cons_Ref_OpenAll__Id
        CloseAllLevels          = 8262, //Cmd_Cons_Ref_CloseAll__Id

        OpenSelectedLevels = 8263, //Cmd_Cons_Ref_OpenSelected__Id

        CloseSelectedLevels     = 8264, //Cmd_Cons_Ref_CloseSelected__Id
        UpperZoomLevel          = 8265, //Cmd_Cons_Ref_UpperZoom__Id
        LowerZoomLevel          = 8266, //Cmd_Cons_Ref_LowerZoom__Id
        Mark                    = 8267, //Cmd_Cons_Ref_Mark__Id
        Default                 = 8268, //Cmd_Cons_Ref_Default__Id

        FocusChange = 8269 //Cmd_Cons_Ref_FocusChange__Id
    }

    /// <summary>
    /// EnuCommandFitting
    /// </summary>
    public enum EnuCommandFitting
    {
        /// <summary>
        /// 8060 to 8073 with no gaps.
        /// </summary>
        None = 0, //Initialisierungswert

        DiscardAllModifications = 8060, //Cmd_Fitting_DiscardAllModi__Id
        CopyLine                = 8061, //Cmd_Fitting_CopyLine__Id
        TakeOverLine            = 8062, //Cmd_Fitting_TakeOverLine__Id
        F4List                  = 8063, //Cmd_Fitting_F4List__Id
        UpperZoomLevel          = 8064, //Cmd_Fitting_UpperZoom__Id
        LowerZoomLevel          = 8065, //Cmd_Fitting_LowerZoom__Id
        FirstOpening            = 8066, //Cmd_Fitting_FirstOpening__Id
        StandardHandlePosition  = 8067, //Cmd_Fitting_StandardHandlePosition__Id
        CopyHandlePosition      = 8068, //Cmd_Fitting_CopyHandlePosition__Id
        AdjustHandlePosition    = 8069, //Cmd_Fitting_AdjustHandlePosition__Id
        MasterDataFitting       = 8070, //Cmd_Fitting_MasterDataFitting__Id
        EditInputParameter      = 8071, //Cmd_Fitting_EditInputParameter__Id
        Reload                  = 8072, //Cmd_Fitting_Reload__Id
        FocusChange             = 8073 //Cmd_Fitting_FocusChange__Id
    }

    /// <summary>
    /// EnuCommandFrame
    /// </summary>
    public enum EnuCommandFrame
    {
        None = 0, //Initialisierungswert

        //bisher: Rahmen_DiscardAllModi
        DiscardAllModifications = 8110, //Cmd_Rahmen_DiscardAllModi__Id

        //bisher: Rahmen_CopyLine
        CopyLine = 8111, //Cmd_Rahmen_CopyLine__Id

        //bisher: Rahmen_TakeOverLine
        TakeOverLine = 8112, //Cmd_Rahmen_TakeOverLine__Id

        //bisher: Rahmen_DeleteSelection
        DeleteSelection = 8113, //Cmd_Rahmen_DeleteSelection__Id

        //bisher: RaumlageRahmen_OpenAll
        OpenAllLevels = 8114, //Cmd_Rahmen_OpenAll__Id

        //bisher: RaumlageRahmen_CloseAll
        CloseAllLevels = 8115, //Cmd_Rahmen_CloseAll__Id

        //bisher: RaumlageRahmen_OpenSel
        OpenSelectedLevels = 8116, //Cmd_Rahmen_OpenSel__Id

        //bisher: RaumlageRahmen_CloseSel
        CloseSelectedLevels = 8117, //Cmd_Rahmen_CloseSel__Id

        //bisher: Rahmen_F4List
        F4List = 8118, //Cmd_Rahmen_F4List__Id

        //bisher: Rahmen_UpperZoom
        UpperZoomLevel = 8119, //Cmd_Rahmen_UpperZoom__Id

        //bisher: Rahmen_LowerZoom
        LowerZoomLevel = 8120, //Cmd_Rahmen_LowerZoom__Id

        //bisher: Rahmen_ProfilBreite
        ProfileWidthRemark = 8121, //Cmd_Rahmen_ProfilBreite__Id

        //bisher: Rahmen_Zuordnung_Profile
        AddProfiles = 8122, //Cmd_Rahmen_Zuordnung_Profile__Id

        //bisher: Rahmen_Anschluss_Profile
        CornerConnectionProfile = 8123, //Cmd_Rahmen_Anschluss_Profile__Id

        //bisher: Rahmen_Zuordnungen
        Attachments = 8124, //Cmd_Rahmen_Zuordnungen__Id

        //bisher: Rahmen_Anschluss_Zuordnungen
        CornerConnectionAttachments = 8125, //Cmd_Rahmen_Anschluss_Zuordnungen__Id

        //bisher: Rahmen_Dimensionen
        DivideAttachments = 8126, //Cmd_Rahmen_Dimensionen__Id

        //bisher: Rahmen_Lage
        Segments = 8127, //Cmd_Rahmen_Lage__Id

        //bisher: Rahmen_Dichtung_Entwaesserung
        DrainageSystem = 8128, //Cmd_Rahmen_Dichtung_Entwaesserung__Id

        /// <summary>
        /// From here on the values no longer follow declaration order: 8129 to 8132, then 8373,
        /// 8378, 8242 and 8257, then 8133 to 8139.
        /// </summary>
        DowelSystem = 8129, //Cmd_Rahmen_Dichtung_Verdübelung__Id

        OutsideProfile = 8130, //Cmd_Rahmen_Auswahl_aussenProfilnummer__Id

        RebateGrooveWorking = 8131, //Cmd_Rahmen_FalzNutBearbei__Id

        DivideFrameProfiles = 8132, //Cmd_Rahmen_Zuordnung_Teilung__Id

        /// <summary>
        /// 8373 and 8378 sit around EnuCommandLayout's 8375 to 8377 and before EnuCommandList's
        /// 8380. 8374 and 8379 are unused.
        /// </summary>
        AddProfilesToProfil = 8373, //Cmd_Rahmen_Zuordnung_Hinzufuegen_E2 

        FrameSystem = 8378,// Cmd_Rahmen_Auswahl_Anschlusssystem

        /// <summary>
        /// 8242 and 8257 lie after EnuCommandAdditionalUnit's 8240 and before
        /// EnuCommandConstructionRef's 8260.
        /// </summary>
        ConnectFrameProfiles = 8242, //Cmd_Rahmen_VerbindungsModi__Id

        ReinforceFrameProfiles = 8257, //Cmd_Rahmen_RahKernverstaerkung__Id

        AttachmentButtThrough = 8133, //Cmd_Rahmen_StossDurchgehend__Id

        AddRebateGrooveWorking = 8134, //Cmd_Rahmen_Hinzufuegen_FalzNutBearbei__Id

        OutsideAngledInsideRound = 8135, //Cmd_Rahmen_FalzNutBearbei_UmschalteSpaltbreite__Id

        Settings = 8136, //Cmd_Rahmen_Einstellungen__Id

        ChangeMaterial = 8137, //Cmd_Rahmen_ChangeMaterial__Id

        FrameComboBox = 8138, //Cmd_Rahmen_FrameComboBox__Id

        FocusChange = 8139 //Cmd_Rahmen_FocusChange__Id
    }

    /// <summary>
    /// EnuCommandHelp
    /// </summary>
    public enum EnuCommandHelp
    {
        /// <summary>
        /// 8330 to 8333 follow EnuCommandOptions' 8326; 8327 to 8329 are unused.
        /// </summary>
        None = 0, //Initialisierungswert

        //bisher: ? verändert
        ShortCutHelpWindow = 8330, //Cmd_Help_ShortCutHelpWindow__Id

        //bisher: ? verändert
        Overview = 8331, //Cmd_Help_Overview__Id

        //bisher: Hilfe_Hilfe
        ShowContextHelp = 8332, //Cmd_Help_Hilfe__Id

        //bisher: Hilfe_WindowsHilfe
        WindowsHelp = 8333, //Cmd_Help_WindowsHilfe__Id
    }

    /// <summary>
    /// There is no None member. 8880 falls between EnuCommandDrawWnd's 8801 and 8901 without
    /// matching any of its values.
    /// </summary>
    public enum EnuCommandTelbetra3dInterface
    {
        Bemassung = DimensionInput,
        DimensionInput = 8880 // Dimension Context Menu Eingabedialog für entsprechenden Punkt oder EIngabemaske
    }

    /// <summary>
    /// EnuCommandLayout
    /// </summary>
    public enum EnuCommandLayout
    {
        None = 0, //Initialisierungswert

        NewLayout                   = 8010, //Cmd_Layout_NewLayout__Id
        SelectionList               = 8011, //Cmd_Layout_SelectionList__Id
        LoadLayout                  = 8012, //Cmd_Layout_LoadLayout__Id
        SaveLayout                  = 8013, //Cmd_Layout_SaveLayout__Id
        Undo                        = 8014, //Cmd_Layout_Undo__Id
        Rectangle                   = 8015, //Cmd_Layout_Rectangle__Id
        Line                        = 8016, //Cmd_Layout_Line__Id
        Arc                         = 8017, //Cmd_Layout_Arc__Id
        Circle                      = 8018, //Cmd_Layout_Circle__Id
        BasketArc                   = 8019, //Cmd_Layout_BasketArc__Id
        Mullion                     = 8020, //Cmd_Layout_Mullion__Id
        Transom                     = 8021, //Cmd_Layout_Transom__Id
        FalseMullionVertical        = 8022, //Cmd_Layout_FalseMullionVertical__Id
        FalseMullionHorizontal      = 8023, //Cmd_Layout_FalseMullionHorizontal__Id
        TwoDottedLine               = 8024, //Cmd_Layout_TwoDottedLine__Id
        PositionInCorner            = 8025, //Cmd_Layout_PositionInCorner__Id
        DeleteInternalParts         = 8026, //Cmd_Layout_DeleteInternalParts__Id
        Couple                      = 8027, //Cmd_Layout_Couple__Id
        CoupleAsDefault             = 8028, //Cmd_Layout_CoupleAsDefault__Id
        TangentialChangeover        = 8029, //Cmd_Layout_TangentialChangeover__Id
        Settings                    = 8030, //Cmd_Layout_Settings__Id
        /// <summary>
        /// ChangeMaterial and MaterialComboBox continue at 8056 and 8057, right after
        /// EnuCommandDimension's last value 8055.
        /// </summary>
        ChangeMaterial              = 8056, //Cmd_Layout_ChangeMaterial__Id
        MaterialComboBox            = 8057, //Cmd_Layout_MaterialComboBox__Id

        /// <summary>
        /// DiscardAllModifications is 8375 and FocusChange is 8376, even though FocusChange is
        /// declared after ShowEditList at 8377.
        /// </summary>
        DiscardAllModifications     = 8375, //Cmd_Layout_DiscardAllModi__Id
        ShowEditList                = 8377, //Cmd_Layout_ShowEditList__Id
        FocusChange                 = 8376, //Cmd_Layout_FocusChange__Id

        /// <summary>
        /// The cursor moves use 8350 to 8353, with no other enum in this file between 8334 and
        /// 8372.
        /// </summary>
        CursorPositionToLeft        = 8350, //Cmd_Layout_CursorPositionToLeft
        CursorPositionToRight       = 8351, //Cmd_Layout_CursorPositionToRight
        CursorPositionToUp          = 8352, //Cmd_Layout_CursorPositionToUp
        CursorPositionToDown        = 8353, //Cmd_Layout_CursorPositionToDown
    }

    /// <summary>
    /// EnuCommandList
    /// </summary>
    public enum EnuCommandList
    {
        /// <summary>
        /// 8380 to 8383, directly before EnuCommandOptions' CAD at 8384.
        /// </summary>
        None = 0, //Initialisierungswert

        Cancel = 8380, //Cmd_List_Cancel__Id
        Accept = 8381, //Cmd_List_Accept__Id
        Up = 8382, //Cmd_List_Up__Id
        Down = 8383, //Cmd_List_Down__Id
    }

    /// <summary>
    /// There is no None member, so a default value is 0 and matches nothing. Unused numbers include
    /// 8605 to 8609, 8614 to 8616 and 8619 to 8629; casting such an int gives an unnamed value.
    /// </summary>
    public enum EnuCommandCAD
    {
        Cancel = 8604, //Cmd_CAD_Cancel__Id
        Print = 8610, //Cmd_CAD_Print__Id
        PrinterSettings = 8611, //Cmd_CAD_PrinterSettings__Id
        DeleteCAD = 8612, //Cmd_CAD_DeleteCAD__Id
        DeleteUserElems = 8613, //Cmd_CAD_DeleteUserElems__Id
        DeleteUserElements = DeleteUserElems,
        SaveInDb = 8617, //Cmd_CAD_SaveInDb__Id
        SaveInFile = 8618, //Cmd_CAD_SaveInFile__Id
        Undo = 8630, //Cmd_CAD_Undo__Id
        Redo = 8631, //Cmd_CAD_Redo__Id
        Cut = 8632, //Cmd_CAD_Cut__Id
        Copy = 8633, //Cmd_CAD_Copy__Id
        Paste = 8634, //Cmd_CAD_Paste__Id
        Delete = 8635, //Cmd_CAD_Delete__Id
        NewLinePP = 8636, //Cmd_CAD_NewLinePP__Id
        NewCircleCPR = 8638, //Cmd_CAD_NewCircleCPR__Id
        /// <summary>
        /// 8637 is unused between NewLinePP and NewCircleCPR.
        /// </summary>
        NewCirclePP = 8639, //Cmd_CAD_NewCircePP__Id
        NewCirclePPP = 8640, //Cmd_CAD_NewCirclePPP__Id
        NewArcCPP = 8641, //Cmd_CAD_NewArcCPP__Id
        NewArcPPP = 8642, //Cmd_CAD_NewAreaPPP__Id
        NewRectOrtho = 8643, //Cmd_CAD_NewRectOrtho__Id
        NewRect = 8644, //Cmd_CAD_NewRect__Id
        NewNEckCP = 8645, //Cmd_CAD_NewNEckCP__Id
        NewNEckCS = 8646, //Cmd_CAD_NewNEckCS__Id
        NewNEckPP = 8647, //Cmd_CAD_NewNEckPP__Id
        NewNEckSS = 8648, //Cmd_CAD_NewNEckSS__Id
        NewNEckPS = 8649, //Cmd_CAD_NewNEckPS__Id
        NewPLOpen = 8650, //Cmd_CAD_NewPLOpen__Id
        NewPLClosed = 8651, //Cmd_CAD_NewPLClosed__Id

        /// <summary>
        /// 8652 to 8671 are unused before the profile commands.
        /// </summary>
        ProfileChoose = 8672, //Cmd_CAD_ProfileChoose__Id
        ProfileHorizontal = 8673, //Cmd_CAD_ProfileHorizontal__Id
        ProfileVertical = 8674, //Cmd_CAD_ProfileVertical__Id

        MoveEntity = 8680, //Cmd_CAD_MoveEntity__Id
        RotateEntity = 8681, //Cmd_CAD_RotateEntity__Id
        /// <summary>
        /// 8682 and 8686 are unused, so OffsetEntity and ReflectEntity skip them.
        /// </summary>
        OffsetEntity = 8683, //Cmd_CAD_OffsetEntity__Id
        EntityProperties = 8684, //Cmd_CAD_EntityProperties__Id
        EntityPropertiesMulti = 8685, //Cmd_CAD_EntityPropertiesMulti__Id
        ReflectEntity = 8687, //Cmd_CAD_ReflectEntity__Id
        ReflectEntityWithAxis = 8688, //Cmd_CAD_ReflectEntityWithAxis__Id
        Stretch = 8689, //Cmd_CAD_Stretch__Id
        StretchWithSel = 8690, //Cmd_CAD_StretchWithSel__Id
        Trim = 8691, //Cmd_CAD_Trim__Id
        Chamfer = 8692, //Cmd_CAD_Chamfer__Id
        Round = 8693, //Cmd_CAD_Round__Id
        TrimStraight = 8694, //Cmd_CAD_TrimStraight

        /// <summary>
        /// 8695 to 8702 are unused before BlockExplode.
        /// </summary>
        BlockExplode = 8703, //Cmd_CAD_BlockExplode__Id
    }
}
