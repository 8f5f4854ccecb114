using System;

namespace Telbetra.Framework.Interop
{
    /// <summary>
    /// Service functions of the native front end.
    /// </summary>
    public static class clsSVCFunc
    {
        /// <summary>
        /// Writes an entry of the task list (the program's activity log) to the trace.
        /// </summary>
        /// <param name="kind">Btrieve.BtrieveConstants.TXT_TASK_START_STANDARD or TXT_TASK_ENDE_STANDARD.</param>
        /// <param name="text">The text of the entry.</param>
        /// <param name="caller">The calling object, or null.</param>
        public static void SchreibeAufTaskList(int kind, string text, object caller)
        {
            string prefix = kind == Btrieve.BtrieveConstants.TXT_TASK_START_STANDARD ? "Start" : "Ende";
            Diagnostics.Trace.Write("TaskList", caller == null ? prefix + ": " + text : prefix + " (" + caller + "): " + text);
        }
    }
}
