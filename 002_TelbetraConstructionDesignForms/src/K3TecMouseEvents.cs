using Telbetra.Telbetra3d.Base;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Wird aufgerufen wenn Mausevents von K3Tec weitergeleitet werden
    /// </summary>
    public class K3TecMouseEvents : IK3TecMouseEvents
    {
        /// <summary>
        /// Wird von K3Tec aufgerufen wenn ein Mausevent vorliegt
        /// </summary>
        /// <param name="type">Typ des Events, z.B. mouse down</param>
        /// <param name="state">Status des Events, für Modifier keys etc.</param>
        /// <param name="screenX">Position x im Control</param>
        /// <param name="screenY">Position y im Conrol</param>
        /// <param name="worldX">Position x in Welt</param>
        /// <param name="worldY">Position y in Welt</param>
        /// <param name="wheelDelta">Wheel delta</param>
        public virtual void OnMouseEvent(MouseEventEnums.AT_Type type, MouseEventEnums.AT_States state, int screenX, int screenY, double worldX, double worldY, int wheelDelta)
        {
            // Screen and world coordinates describe the same point and are both passed on, so
            // handlers need not convert between them. There is no return value, so K3Tec cannot
            // learn whether the event was handled.
            EventHandlers.OnK3TecMouseEvent(type, state, screenX, screenY, worldX, worldY, wheelDelta);
        }
    }
}
