using Microsoft.VisualBasic.CompilerServices;

namespace Telbetra.Framework.Interop.Btrieve
{
    /// <summary>
    /// Record engine operation codes and task list kinds; a module, so the Visual Basic callers use the names
    /// without the class.
    /// </summary>
    [StandardModule]
    public static class BtrieveConstants
    {
        /// <summary>Open a file.</summary>
        public const short BTR_OPEN = 0;

        /// <summary>Read the record whose key equals the key buffer.</summary>
        public const short BTR_GET_EQUAL = 5;

        /// <summary>Create a file.</summary>
        public const short BTR_CREATE = 14;

        /// <summary>Task list entry: an operation starts.</summary>
        public const int TXT_TASK_START_STANDARD = 1;

        /// <summary>Task list entry: an operation ended.</summary>
        public const int TXT_TASK_ENDE_STANDARD = 2;
    }
}
