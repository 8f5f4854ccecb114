using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace Telbetra.Framework.Interop.Win32
{
    /// <summary>
    /// The user32 window calls the program makes, written for the windows of this process (there is no user32
    /// under Mono on Linux). A handle that is no control of this process gives "", false or zero.
    /// </summary>
    public static class User32
    {
        private const int WM_KEYDOWN = 0x100;
        private const int VK_END = 35;
        private const int VK_HOME = 36;
        private const int VK_F4 = 115;
        private const int GWL_HWNDPARENT = -8;

        /// <summary>
        /// Sends a message; handled: WM_KEYDOWN with End / Home (caret to the end / start of a text) and F4
        /// (opens or closes a combo box list).
        /// </summary>
        public static IntPtr SendMessage(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam)
        {
            Control control = Control.FromHandle(hwnd);
            if (control == null || msg != WM_KEYDOWN)
            {
                return IntPtr.Zero;
            }

            int key = wParam.ToInt32();
            var text = control as TextBoxBase;
            var combo = control as ComboBox;
            if (key == VK_END || key == VK_HOME)
            {
                int position = key == VK_END ? control.Text.Length : 0;
                if (text != null)
                {
                    text.SelectionStart = position;
                    text.SelectionLength = 0;
                }
                else if (combo != null && combo.DropDownStyle != ComboBoxStyle.DropDownList)
                {
                    combo.SelectionStart = position;
                    combo.SelectionLength = 0;
                }
            }
            else if (key == VK_F4 && combo != null)
            {
                combo.DroppedDown = !combo.DroppedDown;
            }

            return IntPtr.Zero;
        }

        /// <summary>
        /// The parent window, or zero.
        /// </summary>
        public static IntPtr GetParent(IntPtr hwnd)
        {
            Control control = Control.FromHandle(hwnd);
            if (control == null)
            {
                return IntPtr.Zero;
            }

            var form = control as Form;
            Control parent = form != null && form.Owner != null ? form.Owner : control.Parent;
            return parent != null ? parent.Handle : IntPtr.Zero;
        }

        /// <summary>
        /// Enables or disables the window; true when it was disabled before.
        /// </summary>
        public static bool EnableWindow(IntPtr hwnd, bool enable)
        {
            Control control = Control.FromHandle(hwnd);
            if (control == null)
            {
                return false;
            }

            bool wasDisabled = !control.Enabled;
            control.Enabled = enable;
            return wasDisabled;
        }

        /// <summary>
        /// Copies at most <paramref name="maxCount"/> - 1 characters of the window text; returns their number.
        /// </summary>
        public static int GetWindowText(IntPtr hwnd, StringBuilder text, int maxCount)
        {
            text.Length = 0;
            Control control = Control.FromHandle(hwnd);
            if (control == null || maxCount <= 0)
            {
                return 0;
            }

            string value = control.Text ?? string.Empty;
            if (value.Length > maxCount - 1)
            {
                value = value.Substring(0, maxCount - 1);
            }

            text.Append(value);
            return value.Length;
        }

        /// <summary>
        /// The window's bounds on the screen (position and size).
        /// </summary>
        public static bool GetWindowRect(IntPtr hwnd, ref Rectangle rect)
        {
            Control control = Control.FromHandle(hwnd);
            if (control == null)
            {
                return false;
            }

            rect = control.Parent == null ? control.Bounds : control.Parent.RectangleToScreen(control.Bounds);
            return true;
        }

        /// <summary>
        /// Changes a window value; handled: GWL_HWNDPARENT (the owner of a form). Returns the former value.
        /// </summary>
        public static int SetWindowLong(IntPtr hwnd, int index, int value)
        {
            var form = Control.FromHandle(hwnd) as Form;
            if (form == null || index != GWL_HWNDPARENT)
            {
                return 0;
            }

            int previous = form.Owner != null ? form.Owner.Handle.ToInt32() : 0;
            var owner = Control.FromHandle(new IntPtr(value)) as Form;
            if (owner != form)
            {
                form.Owner = owner;
            }

            return previous;
        }

        /// <summary>
        /// Brings the window's form to the front and activates it.
        /// </summary>
        public static bool SetForegroundWindow(IntPtr hwnd)
        {
            Control control = Control.FromHandle(hwnd);
            Form form = control == null ? null : control.FindForm();
            if (form == null)
            {
                return false;
            }

            form.BringToFront();
            form.Activate();
            return true;
        }

        /// <summary>
        /// Activates the window's form; returns the form that was active before, or zero.
        /// </summary>
        public static IntPtr SetActiveWindow(IntPtr hwnd)
        {
            Form active = Form.ActiveForm;
            Control control = Control.FromHandle(hwnd);
            Form form = control == null ? null : control.FindForm();
            if (form == null)
            {
                return IntPtr.Zero;
            }

            form.Activate();
            return active != null ? active.Handle : IntPtr.Zero;
        }
    }
}
