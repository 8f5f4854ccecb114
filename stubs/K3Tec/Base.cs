// Stand-in for the native K3Tec 3D/CAD engine (Telbetra.Telbetra3d.Base): the event interfaces and enums
// that the engine's canvases raise towards part 002.
using System;

namespace Telbetra.Telbetra3d.Base
{
    public interface IK3TecKeyEvents
    {
        bool OnKeyEvent(object sender, int nativeKey, bool shift, bool ctrl, bool alt);
    }

    public interface IK3TecMouseEvents
    {
        void OnMouseEvent(MouseEventEnums.AT_Type type, MouseEventEnums.AT_States state, int screenX, int screenY, double worldX, double worldY, int wheelDelta);
    }

    public interface IK3TecViewEvents
    {
        bool OnViewChangedEvent(object sender);
        bool OnNewCADElement(IntPtr elem);
        bool OnUserConfigChanged();
        bool OnK3TecCommandActive(bool active);
        bool OnDimensionTypeChanged(string name);
        bool OnLayerChanged(string name);
        bool OnSetScrollbars(bool set);
        bool OnZeichnungEvent(EnuZeichnungEvent ev);
    }

    public static class MouseEventEnums
    {
        public enum AT_Type
        {
            AT_DOWN,
            AT_UP,
            AT_MOVE,
            AT_DBLCLICK,
            AT_MOUSEWHEEL
        }

        [Flags]
        public enum AT_States
        {
            AS_LBUTTON = 1,
            AS_RBUTTON = 2,
            AS_SHIFT = 4,
            AS_CONTROL = 8,
            AS_MENU = 16
        }
    }

    public enum EnuZeichnungEvent
    {
        EnuZeichnungEventChanged
    }
}
