/*
 * Numbers the sash commands, mainly from 8074 to 8109. The common editing actions at 8080 to 8090
 * follow the same order as in the sashbar and panel enums.
 */
namespace Telbetra.Construction.Design.Forms.Command
{
    public enum EnuCommandSash
    {
        None = 0,
        DiscardAllModifications = 8080,
        CopyLine = 8081,
        TakeOverLine = 8082,
        DeleteSelection = 8083,
        OpenAllLevels = 8084,
        CloseAllLevels = 8085,
        OpenSelectedLevels = 8086,
        CloseSelectedLevels = 8087,
        F4List = 8088,
        UpperZoomLevel = 8089,
        LowerZoomLevel = 8090,
        SashSystem = 8091,
        ProfileWidthRemark = 8092,
        AddProfiles = 8093,
        CornerConnectionProfile = 8094,
        SashFIFFiller = 8095,
        /// <summary>
        /// Corner variants sit ten above their plain fillers: SashFIFFiller 8095 pairs with
        /// CornerSashFIFFiller 8105, and FrameFiller 8096 with CornerFrameFiller 8106.
        /// </summary>
        CornerSashFIFFiller = 8105,
        FrameFiller = 8096,
        CornerFrameFiller = 8106, 
        Segments = 8097,
        FrameInsideWithFIF = 8098,
        FacePlateVariant = 8075,
        AddProfilesToProfil = 8374,
        ConnectSashProfiles = 8243,
        ReinforceSashProfiles = 8258,
        DivideSashFiller = 8244,
        CopyClearanceEdge = 8099,
        WasteRenainderWidth = 8100,
        FillerButtThrough = 8101,
        OutsideAngledInsideRound = 8102,
        Settings = 8107, 
        CounterSashOutside = 8103,
        CounterSashInside = 8104,
        ChangeMaterial = 8108,
        SashComboBox = 8109,
        /// <summary>
        /// FocusChange is 8074, the lowest value here, though it is declared last.
        /// </summary>
        FocusChange = 8074
    }
}
