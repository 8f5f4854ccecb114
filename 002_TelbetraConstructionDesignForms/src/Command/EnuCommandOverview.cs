/*
 * Numbers the overview commands, mostly in the 8000 to 8009 block, with a few higher ids such as
 * 8239, 8241 and 8391 to 8393.
 */
namespace Telbetra.Construction.Design.Forms.Command
{
    public enum EnuCommandOverview
    {
        None                                 = 0,
        SingleTypeUsable                     = 8000,
        Information                          = 8001,
        DefineClipping                       = 8002,
        FullScreen                           = 8003,
        RotateView                           = 8004,
        CadAnalysis                          = 8005,
        CadDrawing                           = 8006,
        ReflectPosition                      = 8007,
        CheckEControl                        = 8008,
        Settings                             = 8009,
        ViewAsFromOutside                    = 8241,
        /// <summary>
        /// Alias of ViewAsFromOutside, so both names are 8241 and a switch can carry only one of
        /// them as a case label.
        /// </summary>
        RecordedFromTheOutsideView           = ViewAsFromOutside,
        PositionSketchSettings               = 8391, 
        Import                               = 8392,
        Export                               = 8393, 
        PartialProduction                    = 8239
    }
}
