using Telbetra.Telbetra3d.Base;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Wird von K3Tec auf Änderungen an der View etc. benachrichtigt
    /// </summary>
    public class K3TecViewEvents : IK3TecViewEvents
    {
        /// <summary>
        /// Wird aufgerufen wenn sich die Ansicht geändert hat, z.B: nach einem Push im MFC/MDI-Fenster/Zoom ausgeführt wurde
        /// </summary>
        /// <param name="sender">Der View. Kann eine Instanz CAXView oder CAXView3D sein</param>
        public virtual bool OnViewChangedEvent(object sender)
        {
            // Always reports success to K3Tec, whatever the handler does with the change.
            EventHandlers.OnK3TecViewChangedEvent(sender);
            return true;
        }

        /// <summary>Wenn ein neues Element hinzugefügt oder ein vorhandnes überschrieben wurde</summary>
        /// <param name="elem">CADElement</param>
        public virtual bool OnNewCADElement(System.IntPtr elem)
        {
            // The element arrives as a native pointer and is passed on unchanged; nothing here
            // reads or frees it.
            EventHandlers.OnK3TecNewCADElementEvent(elem);
            return true;
        }

        /// <summary>Wenn der User Config in K3Tec geändert wurde</summary>
        public virtual bool OnUserConfigChanged()
        {
            // Forwarded without arguments; handlers must read the new configuration themselves.
            EventHandlers.OnK3TecUserConfigChanged();
            return true;
        }

        /// <summary>Wenn ein K3Tec-Zeichenkommando startet oder beendet</summary>
        /// <param name="active">true start, false ende</param>
        public virtual bool OnK3TecCommandActive(bool active)
        {
            // Called once with true at the start and once with false at the end of a drawing
            // command.
            EventHandlers.OnK3TecCommandActive(active);
            return true;
        }

        /// <summary>Wenn der User den aktuellen Bemaßungstypen in K3Tec ändert</summary>
        /// <param name="name">Name des neuen Bemaßungstypen</param>
        public virtual bool OnDimensionTypeChanged(string name)
        {
            // The name is passed through as received; it is not checked against known dimension
            // types.
            EventHandlers.OnK3TecDimensionTypeChanged(name);
            return true;
        }

        /// <summary>Wenn der User den aktiven Layer in K3Tec wechselt</summary>
        /// <param name="name">Name des neuen aktiven Layers</param>
        public virtual bool OnLayerChanged(string name)
        {
            // Returns true even if no handler reacts to the layer change.
            EventHandlers.OnK3TecLayerChanged(name);
            return true;
        }

        /// <summary>
        /// Einstellen ob die ScrollBalken im Zeichenbereich sichtbar sind
        /// </summary>
        /// <param name="set">true: an, false: aus</param>
        public virtual bool OnSetScrollbars(bool set)
        {
            // Only forwarded; showing or hiding the scroll bars is left to the handler.
            EventHandlers.OnK3TecSetScrollbars(set);
            return true;
        }

        /// <summary>
        /// Ein Event vom K3TecZeichnungsmanager
        /// Erreignis des managers /Ereignis der Zeichnung /event from cadburo
        /// </summary>
        /// <param name="ev">the event</param>
        public virtual bool OnZeichnungEvent(EnuZeichnungEvent ev)
        {
            // The manager event value is passed on as received; every kind of event returns true.
            EventHandlers.OnK3TecZeichnungEvent(ev);
            return true;
        }
    }
}
