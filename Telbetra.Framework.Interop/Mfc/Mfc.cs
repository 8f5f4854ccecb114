using System;
using System.Drawing;

namespace Telbetra.Framework.Interop.Mfc
{
    /// <summary>
    /// The colours of the native MFC shell; without the shell, the system colours.
    /// </summary>
    public static class AfxGlobalData
    {
        /// <summary>The face colour of the shell's bars (the panels' background).</summary>
        public static Color ColorBarFace
        {
            get { return SystemColors.Control; }
        }
    }

    /// <summary>
    /// An extension that the native MFC shell calls back.
    /// </summary>
    public interface IMFCExtension
    {
    }

    /// <summary>
    /// Hands extensions to the native MFC shell.
    /// </summary>
    public static class MFCExtensionSetter
    {
        private static IMFCExtension s_Extension;

        /// <summary>
        /// Registers the extension the shell calls back; without the native shell nothing calls it.
        /// </summary>
        public static void SetMFCExtension(IMFCExtension extension)
        {
            s_Extension = extension;
        }
    }
}
