/*
 * Numbers the panel commands. The shared actions from DiscardAllModifications to LowerZoomLevel
 * take 8180 to 8190, in the same order as the sash block at 8080 to 8090, shifted by 100.
 */
namespace Telbetra.Construction.Design.Forms.Command
{
    public enum EnuCommandPanel
    {
        None                    = 0,
        DiscardAllModifications = 8180,
        CopyLine                = 8181,
        TakeOverLine            = 8182,
        DeleteSelection         = 8183,
        OpenAllLevels           = 8184,
        CloseAllLevels          = 8185,
        OpenSelectedLevels      = 8186,
        CloseSelectedLevels     = 8187,
        F4List                  = 8188,
        UpperZoomLevel          = 8189,
        LowerZoomLevel          = 8190,
        StandardPane            = 8191,
        /// <summary>
        /// The values do not rise with declaration order: MountingType, StandardSandwich,
        /// FocusChange and Edit take 8171 to 8174, below the 8180 block.
        /// </summary>
        MountingType            = 8171,
        FirstSpecialPane        = 8192,
        SecondSpecialPane       = 8193,
        AirGap                  = 8194,
        Sketch                  = 8195,
        Comments                = 8196,
        Costs                   = 8197,
        SashBarCost             = 8198,
        SandwichArticle         = 8199,
        FurtherInformations     = 8200,
        CornerConnectionProfile = 8247,
        Edit                    = 8174,
        StandardKindOfPane      = 8201,
        StandardSandwich        = 8172,
        MarkSamePanels          = 8202,
        Settings                = 8203,
        CounterSashOutside      = 8204,
        CounterSashInside       = 8205,
        FocusChange             = 8173,
        Search                  = 8206, 
        Dpi                     = 8209,
        /// <summary>
        /// Dormenia and Norvivex take 8207 and 8208 and Torvavik takes 8245, while Dpi at 8209 is
        /// declared before them.
        /// </summary>
        Dormenia                    = 8207,
        Norvivex               = 8208,
        Torvavik                   = 8245
    }
}
