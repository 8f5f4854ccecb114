namespace Telbetra.Construction.Design.Constants
{
    /// <summary>
    /// Indexes of the allowed-input strings (Public60.gsEingabeMenge).
    /// </summary>
    public enum eKeyCode
    {
        glKcEinlegerfolge = 5
    }

    /// <summary>
    /// Element kinds of a field.
    /// </summary>
    public enum eElement
    {
        glElBFluegel = 2
    }

    /// <summary>
    /// Picture numbers of the display parameters (gtDarstPar.iNr).
    /// </summary>
    public enum eBldzu
    {
        glBldEL = 1
    }

    /// <summary>
    /// Zoom modes of a picture.
    /// </summary>
    public enum eStrZoom
    {
        glStrZoomNa = 0
    }
}

namespace Telbetra.Construction.Design
{
    /// <summary>
    /// Program parts, as asked with Callbacks.Modul_Initialisiert.
    /// </summary>
    public enum Modul : short
    {
        SPROSSEN = 600
    }
}
