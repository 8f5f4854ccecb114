using System;
using System.Windows.Forms;

namespace Telbetra.Framework.UI
{
    /// <summary>
    /// A window handle as an <see cref="IWin32Window"/> (owner of dialogs).
    /// </summary>
    public class Win32Window : IWin32Window
    {
        private readonly IntPtr m_Handle;

        /// <summary>
        /// Wraps the handle.
        /// </summary>
        public Win32Window(IntPtr handle)
        {
            m_Handle = handle;
        }

        /// <inheritdoc/>
        public IntPtr Handle
        {
            get { return m_Handle; }
        }
    }
}
