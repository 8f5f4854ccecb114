using System;

namespace Telbetra.Framework.Diagnostics
{
    /// <summary>
    /// The program's trace log.
    /// </summary>
    public static class Trace
    {
        /// <summary>
        /// Writes a line under a category to the trace listeners.
        /// </summary>
        public static void Write(string category, string text)
        {
            System.Diagnostics.Trace.WriteLine(string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1}", DateTime.Now, text), category);
        }
    }
}
