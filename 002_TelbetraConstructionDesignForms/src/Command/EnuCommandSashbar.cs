/*
 * Numbers the sashbar commands. The shared editing actions sit at 8140 to 8150, Combination to
 * Y_Sashbar at 8151 to 8156, further input steps up to 8170, and the cursor moves and Figure at
 * 8175 to 8179. Dimension choices and figure storage start at 8354. These values fill gaps in the
 * panel enum without clashing with it: 8171 to 8174 belong to the panel, and its main block starts
 * at 8180.
 */
namespace Telbetra.Construction.Design.Forms.Command
{
    public enum EnuCommandSashbar
    {
        None                                                 = 0,
        DiscardAllModifications                              = 8140,
        CopyLine                                             = 8141,
        TakeOverLine                                         = 8142,
        DeleteSelection                                      = 8143,
        OpenAllLevels                                        = 8144,
        CloseAllLevels                                       = 8145,
        OpenSelectedLevels                                   = 8146,
        CloseSelectedLevels                                  = 8147,
        F4List                                               = 8148,
        UpperZoomLevel                                       = 8149,
        LowerZoomLevel                                       = 8150,
        Combination                                          = 8151,
        HorizontalSingle                                     = 8152,
        VerticalSingle                                       = 8153,
        SlantedSingle                                        = 8154,
        ArchedSingle                                         = 8155,
        Y_Sashbar                                            = 8156,
        DeleteInput                                          = 8157,
        Information                                          = 8158,
        DeleteLastInput                                      = 8159,
        TakeOverClearanceEdge                                = 8160,
        TakeOverSamePositionOfCombinations                   = 8161,
        /// <summary>
        /// Finer reference choices follow at 8354 to 8356, and finer direction choices at 8357 to
        /// 8368.
        /// </summary>
        DimensionReference                                   = 8162,
        DimensionDirection                                   = 8163,
        SetConcentric                                        = 8164,
        TakeOverRise                                         = 8165,
        Settings                                             = 8166,
        CounterSashOutside                                   = 8167,
        CounterSashInside                                    = 8168,
        F6ChangeEditAdjList                                  = 8169,
        MenuAdjustmentSteps                                  = 8170,
        /// <summary>
        /// BemBezugDropDownButton and BemLageDropDownButton reuse 8162 and 8163, the values of
        /// DimensionReference and DimensionDirection. Each pair therefore compares equal, and a
        /// switch cannot list both names as separate cases.
        /// </summary>
        BemBezugDropDownButton                               = 8162,
        BemLageDropDownButton                                = 8163,
        CursorPositionToLeft                                 = 8175,
        CursorPositionToRight                                = 8176,
        CursorPositionToUp                                   = 8177,
        CursorPositionToDown                                 = 8178,
        Figure                                               = 8179,
        DimensionReference_Side                              = 8354,
        DimensionReference_SashClearance                     = 8355,
        DimensionReference_Frame                             = 8356,
        /// <summary>
        /// The four plain directions run Upper 8357, Right 8358, Lower 8359 and Left 8360, which is
        /// clockwise from the top.
        /// </summary>
        DimensionDirection_From_Upper                        = 8357,
        DimensionDirection_From_Right                        = 8358,
        DimensionDirection_From_Lower                        = 8359,
        DimensionDirection_From_Left                         = 8360,
        /// <summary>
        /// Upper and lower relating to left take 8361 and 8362, and relating to right take 8363 and
        /// 8364.
        /// </summary>
        DimensionDirection_From_Upper_relating_Left          = 8361,
        DimensionDirection_From_Lower_relating_Left          = 8362,
        DimensionDirection_From_Upper_relating_right         = 8363,
        DimensionDirection_From_Lower_relating_right         = 8364,

        /// <summary>
        /// Left and right relating to lower take 8365 and 8366, and relating to upper take 8367 and
        /// 8368, so all twelve direction values run contiguously from 8357.
        /// </summary>
        DimensionDirection_From_Left_relating_lower          = 8365,
        DimensionDirection_From_Right_relating_lower         = 8366,
        DimensionDirection_From_Left_relating_upper          = 8367,
        DimensionDirection_From_Right_relating_upper         = 8368,

        TangentialChangeover                                 = 8369,
        /// <summary>
        /// DimensionReference_InputField at 8370 comes after the direction block instead of beside
        /// the reference choices at 8354 to 8356.
        /// </summary>
        DimensionReference_InputField                        = 8370,
        FigureLoad                                           = 8371,
        FigureSave                                           = 8372,
        /// <summary>
        /// The figure storage values are not contiguous: FigureLoad 8371, FigureSave 8372,
        /// FigureAppend 8379, FigureDelete 8388.
        /// </summary>
        FigureAppend                                         = 8379, 
        FigureDelete                                       = 8388
    }
}
