using System;
using System.Windows.Forms;

namespace Telbetra.Framework.UI
{
    /// <summary>
    /// Finds the control that has the keyboard focus.
    /// </summary>
    public static class Focus
    {
        /// <summary>
        /// The focused control of the active form (following the ActiveControl chain), or null.
        /// </summary>
        public static Control GetFocusControl()
        {
            Control control = Form.ActiveForm;
            if (control == null)
            {
                return null;
            }

            var container = control as IContainerControl;
            while (container != null && container.ActiveControl != null)
            {
                control = container.ActiveControl;
                container = control as IContainerControl;
            }

            return control;
        }

        /// <summary>
        /// The focused control or its nearest parent of the given type, or null.
        /// </summary>
        public static Control GetFocusControlWithType(Type type)
        {
            for (Control control = GetFocusControl(); control != null; control = control.Parent)
            {
                if (type.IsInstanceOfType(control))
                {
                    return control;
                }
            }

            return null;
        }
    }
}
