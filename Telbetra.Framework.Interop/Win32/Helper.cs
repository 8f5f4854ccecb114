using System;
using System.Windows.Forms;

namespace Telbetra.Framework.Interop.Win32
{
    /// <summary>
    /// Window helpers.
    /// </summary>
    public static class Helper
    {
        /// <summary>
        /// Brings the window's form to the front and activates it, also when it is minimised.
        /// </summary>
        public static void SetForegroundWindowForced(IntPtr hwnd)
        {
            Control control = Control.FromHandle(hwnd);
            Form form = control == null ? null : control.FindForm();
            if (form == null)
            {
                return;
            }

            if (form.WindowState == FormWindowState.Minimized)
            {
                form.WindowState = FormWindowState.Normal;
            }

            User32.SetForegroundWindow(form.Handle);
        }
    }
}
