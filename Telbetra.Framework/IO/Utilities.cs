using System;

namespace Telbetra.Framework.IO
{
    /// <summary>
    /// File helpers.
    /// </summary>
    public class Utilities : SingletonBase<Utilities>
    {
        private Utilities()
        {
        }

        /// <summary>
        /// The type whose serialised form the buffer holds; null when the buffer is of no registered older
        /// format (the current drawing data is read by its owner).
        /// </summary>
        public Type GetFileType(byte[] buffer)
        {
            return null;
        }
    }
}
