using System;

namespace Telbetra.Framework
{
    /// <summary>
    /// Extension methods for exceptions.
    /// </summary>
    public static class ExceptionExtensions
    {
        /// <summary>
        /// Writes the exception to the trace log.
        /// </summary>
        public static void Log(this Exception e)
        {
            if (e != null)
            {
                Diagnostics.Trace.Write("Exception", e.ToString());
            }
        }
    }
}
